' Holds the form-wide state of frmMain as fields that its methods share: arrays, counters, flags,
' six ADO connection, recordset and command sets, and the menu, combo box and browser controls.
' Option Compare Text makes string comparisons with =, <, > and Like in this file ignore letter
' case, so names that differ only in case are treated as equal.
Option Compare Text
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Net
Imports System.Threading
Imports System.Convert

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	Private nut() As nuttype
	Private ord() As Integer
	Private lan As String 'language used for analysis
	Private nun() As Integer
	Private numtab As Integer
	Private rda As Integer
	Private findcode() As Integer
	Private trueversion As Integer
	Private previousdiet As Integer
	Private recipename As String
	Private recipeno As Integer
	''' <summary>
	''' These are fields rather than locals, so a value set by one method is still there when
	''' another method runs. Any method that reuses them can change what other methods see.
	''' </summary>
	Private a, b, c, d As Integer
	Private n As Integer
	Private an As String
	Private tot() As Single
	Private fibycomp As Boolean
	Private dowhat As String
	Private chosenfood, chosenfood2 As Integer
	Private partword As String
	Private nn() As String
	Private uni() As String
	Private dec() As Integer
	Private drv() As Single
	Private nmeal() As String
	Private custom As Boolean
	Private n1, n2 As Integer
	Private exch, fac As Single
	Private sens As Single
	Private satsens As Single
	Private nmessens As Single
	Private fibsens As Single
	' cn: windiets.mdb; cn2, cn3: the open workspace; cn4: a recipe file; cn5: dietprod.mdb;
	' cn6: a research database, or windiets.mdb for the password jobs.
	Private cn As ADODB.Connection, rs As ADODB.Recordset, cmd As ADODB.Command
	''' <summary>
	''' Each connection has its own recordset and command variable. A recordset can stay open on one
	''' source while another source is read.
	''' </summary>
	Private cn2 As ADODB.Connection, rs2 As ADODB.Recordset, cmd2 As ADODB.Command
	Private cn3 As ADODB.Connection, rs3 As ADODB.Recordset, cmd3 As ADODB.Command
	Private cn4 As ADODB.Connection, rs4 As ADODB.Recordset, cmd4 As ADODB.Command
	Private cn5 As ADODB.Connection, rs5 As ADODB.Recordset, cmd5 As ADODB.Command
	Private cn6 As ADODB.Connection, rs6 As ADODB.Recordset, cmd6 As ADODB.Command
	''' <summary>
	''' Shared, so every frmMain instance reads and writes this one TextBox reference.
	''' </summary>
	Public Shared tx As TextBox
	Friend WithEvents mnuMacro As MenuItem
	Friend WithEvents mnuStandard As MenuItem
	Friend WithEvents mnuOpendiet As MenuItem
	Friend WithEvents mnuSavediet As MenuItem
	Friend WithEvents mnuActopen As MenuItem
	Friend WithEvents mnuActsave As MenuItem
	Friend WithEvents WebBrowser1 As WebBrowser
	Friend WithEvents WebBrowser2 As WebBrowser
	Private datafolder As String

#Region " Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As ToolTip
    Public MainMenu1 As MainMenu
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents da As MenuItem
    Friend WithEvents sp As MenuItem
    Friend WithEvents pr As MenuItem
    Friend WithEvents fi As MenuItem
    Friend WithEvents it As MenuItem
    Friend WithEvents pl As MenuItem
    Friend WithEvents li As MenuItem
    Friend WithEvents ma As MenuItem
    Friend WithEvents mnuDel As MenuItem
    Friend WithEvents mnuCombine As MenuItem
#End Region

    ''' <summary>
    ''' A single shared field, so the class stores at most one default instance at a time.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmMain
    Private Shared m_InitializingDefInstance As Boolean
End Class
