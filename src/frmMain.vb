Option Compare Text
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Net
Imports System.Threading
Imports System.Convert

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Declared without bounds, so the array is Nothing until some method runs ReDim on it. Calling
	''' UBound on it or indexing it before then throws. A ReDim without Preserve discards every
	''' nuttype element already stored.
	''' </summary>
	Private nut() As nuttype
	''' <summary>
	''' Starts as Nothing, like the other unsized arrays in this form. ReDim Preserve keeps existing
	''' entries only while the array stays one-dimensional or only its last dimension changes.
	''' </summary>
	Private ord() As Integer
	''' <summary>
	''' Starts as Nothing. Under Option Compare Text at the top of this file, = and &lt;&gt;
	''' comparisons against this value ignore letter case, so values that differ only in case count
	''' as equal.
	''' </summary>
	Private lan As String 'language used for analysis
	Private nun() As Integer
	''' <summary>
	''' Form-level Integer that starts at 0 and keeps its value between calls, so any method reading
	''' it sees whatever the last writer left.
	''' </summary>
	Private numtab As Integer
	Private rda As Integer
	''' <summary>
	''' Unsized Integer array that stays Nothing until a ReDim. Code that loops to UBound(findcode)
	''' must not run before that.
	''' </summary>
	Private findcode() As Integer
	Private trueversion As Integer
	Private previousdiet As Integer
	Private recipename As String
	Private recipeno As Integer
	''' <summary>
	''' VB.NET applies As Integer to every name in this list, so all four are Integer fields
	''' starting at 0. Being form-level, they are shared by every method rather than private to one
	''' call, and a method that changes one changes it for all the others.
	''' </summary>
	Private a, b, c, d As Integer
	Private n As Integer
	Private an As String
	''' <summary>
	''' Single array, unsized until a ReDim. Each element starts at 0.0 after ReDim, and ReDim
	''' Preserve keeps the totals already stored.
	''' </summary>
	Private tot() As Single
	''' <summary>
	''' Boolean field that starts False and keeps whatever value a method last set, across menu
	''' actions.
	''' </summary>
	Private fibycomp As Boolean
	''' <summary>
	''' Any = or Like test against this string in this file ignores case because of Option Compare
	''' Text.
	''' </summary>
	Private dowhat As String
	''' <summary>
	''' Both names take As Integer, so chosenfood2 is an Integer too, starting at 0 like chosenfood.
	''' </summary>
	Private chosenfood, chosenfood2 As Integer
	''' <summary>
	''' The Like operator in this file follows Option Compare Text, so a pattern match on this value
	''' ignores letter case.
	''' </summary>
	Private partword As String
	''' <summary>
	''' Unsized String array. Its elements start as Nothing after a ReDim, not as empty strings,
	''' until a method assigns them.
	''' </summary>
	Private nn() As String
	Private uni() As String
	Private dec() As Integer
	Private drv() As Single
	''' <summary>
	''' String array that is Nothing until a ReDim sizes it. Its elements are Nothing until
	''' assigned.
	''' </summary>
	Private nmeal() As String
	''' <summary>
	''' Boolean field that starts False and stays set across menu actions until a method clears it.
	''' </summary>
	Private custom As Boolean
	''' <summary>
	''' Both n1 and n2 are Integer fields starting at 0, because the As clause covers every name in
	''' the list.
	''' </summary>
	Private n1, n2 As Integer
	''' <summary>
	''' Both exch and fac are Single, holding about seven significant digits, and both start at 0.0.
	''' </summary>
	Private exch, fac As Single
	''' <summary>
	''' This field and the three Single fields below start at 0.0 until a method assigns them, so a
	''' value read before assignment is zero.
	''' </summary>
	Private sens As Single
	Private satsens As Single
	Private nmessens As Single
	Private fibsens As Single
	''' <summary>
	''' Six separate connection, recordset and command triples can be open at the same time, so one
	''' query need not replace the rows another method is still reading. All start as Nothing until
	''' created with New. They are form-level, so a method that reopens one of them discards the
	''' position any other method held on it.
	''' </summary>
	Private cn As ADODB.Connection, rs As ADODB.Recordset, cmd As ADODB.Command
	Private cn2 As ADODB.Connection, rs2 As ADODB.Recordset, cmd2 As ADODB.Command
	Private cn3 As ADODB.Connection, rs3 As ADODB.Recordset, cmd3 As ADODB.Command
	Private cn4 As ADODB.Connection, rs4 As ADODB.Recordset, cmd4 As ADODB.Command
	Private cn5 As ADODB.Connection, rs5 As ADODB.Recordset, cmd5 As ADODB.Command
	Private cn6 As ADODB.Connection, rs6 As ADODB.Recordset, cmd6 As ADODB.Command
	''' <summary>
	''' Shared, so there is one reference for every frmMain instance, and other classes can reach it
	''' as frmMain.tx without an instance. It is Nothing until some code assigns a TextBox.
	''' </summary>
	Public Shared tx As TextBox
	''' <summary>
	''' WithEvents lets methods handle these menu items through Handles clauses. Assigning a new
	''' MenuItem to one of these fields moves those handlers from the old object to the new one.
	''' </summary>
	Friend WithEvents mnuMacro As MenuItem
	Friend WithEvents mnuStandard As MenuItem
	Friend WithEvents mnuOpendiet As MenuItem
	Friend WithEvents mnuSavediet As MenuItem
	Friend WithEvents mnuActopen As MenuItem
	Friend WithEvents mnuActsave As MenuItem
	''' <summary>
	''' Both browser controls are WithEvents, so handlers such as DocumentCompleted can be bound
	''' with Handles and follow whatever control the field holds.
	''' </summary>
	Friend WithEvents WebBrowser1 As WebBrowser
	Friend WithEvents WebBrowser2 As WebBrowser
	''' <summary>
	''' String that is Nothing until a method assigns a file name, so code reading it first must
	''' allow for Nothing.
	''' </summary>
	Private datafolder As String

#Region " Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Public field, so other classes holding a frmMain reference can set tool tips through it
	''' directly.
	''' </summary>
	Public ToolTip1 As ToolTip
    ''' <summary>
    ''' Public, so code outside the form can reach the menu tree through a frmMain reference.
    ''' </summary>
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
    ''' Shared, so one frmMain reference is held for the whole application rather than per instance.
    ''' It is Nothing until some code assigns it.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmMain
    ''' <summary>
    ''' Shared Boolean that starts False and has one value for the whole application.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
End Class
