Option Compare Text
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Fi49 As System.Windows.Forms.MenuItem
	Public WithEvents Fi50 As System.Windows.Forms.MenuItem
	Public WithEvents Fi51 As System.Windows.Forms.MenuItem
	Public WithEvents Fi52 As System.Windows.Forms.MenuItem
	Public WithEvents Fi53 As System.Windows.Forms.MenuItem
	Public WithEvents Fi54 As System.Windows.Forms.MenuItem
	Public WithEvents Fi55 As System.Windows.Forms.MenuItem
	Public WithEvents Fi56 As System.Windows.Forms.MenuItem
	Public WithEvents Fi57 As System.Windows.Forms.MenuItem
	Public WithEvents Fi58 As System.Windows.Forms.MenuItem
	Public WithEvents Fi59 As System.Windows.Forms.MenuItem
	Public WithEvents Fi60 As System.Windows.Forms.MenuItem
	Public WithEvents Fi61 As System.Windows.Forms.MenuItem
	Public WithEvents Fi62 As System.Windows.Forms.MenuItem
	Public WithEvents Fi63 As System.Windows.Forms.MenuItem
	Public WithEvents Fi64 As System.Windows.Forms.MenuItem
	Public WithEvents Fi65 As System.Windows.Forms.MenuItem
	Public WithEvents Fi66 As System.Windows.Forms.MenuItem
	Public WithEvents Fi67 As System.Windows.Forms.MenuItem
	Public WithEvents Fi68 As System.Windows.Forms.MenuItem
	Public WithEvents Fi70 As System.Windows.Forms.MenuItem
	Public WithEvents Fi71 As System.Windows.Forms.MenuItem
	Public WithEvents Fi72 As System.Windows.Forms.MenuItem
	Public WithEvents Fi73 As System.Windows.Forms.MenuItem
	Public WithEvents Fi74 As System.Windows.Forms.MenuItem
	Public WithEvents Fi75 As System.Windows.Forms.MenuItem
	Public WithEvents Fi76 As System.Windows.Forms.MenuItem
	Public WithEvents Fi77 As System.Windows.Forms.MenuItem
	Public WithEvents Fi78 As System.Windows.Forms.MenuItem
	Public WithEvents Fi79 As System.Windows.Forms.MenuItem
	Public WithEvents Fi80 As System.Windows.Forms.MenuItem
	Public WithEvents Fi81 As System.Windows.Forms.MenuItem
	Public WithEvents Fi82 As System.Windows.Forms.MenuItem
	Public WithEvents Fi83 As System.Windows.Forms.MenuItem
	Public WithEvents Fi84 As System.Windows.Forms.MenuItem
	Public WithEvents Fi85 As System.Windows.Forms.MenuItem
	Public WithEvents Fi86 As System.Windows.Forms.MenuItem
	Public WithEvents Fi87 As System.Windows.Forms.MenuItem
	Public WithEvents Fi88 As System.Windows.Forms.MenuItem
	Public WithEvents Fi89 As System.Windows.Forms.MenuItem
	Public WithEvents Fi90 As System.Windows.Forms.MenuItem
	Public WithEvents Fi91 As System.Windows.Forms.MenuItem
	Public WithEvents Fi92 As System.Windows.Forms.MenuItem
	Public WithEvents Fi93 As System.Windows.Forms.MenuItem
	Public WithEvents Fi94 As System.Windows.Forms.MenuItem
	Public WithEvents Fi95 As System.Windows.Forms.MenuItem
	Public WithEvents Fi96 As System.Windows.Forms.MenuItem
	Public WithEvents Fi97 As System.Windows.Forms.MenuItem
	Public WithEvents Fi98 As System.Windows.Forms.MenuItem
	Public WithEvents Fi99 As System.Windows.Forms.MenuItem
	Public WithEvents Fi100 As System.Windows.Forms.MenuItem
	Public WithEvents Fi101 As System.Windows.Forms.MenuItem
	Public WithEvents Fi102 As System.Windows.Forms.MenuItem
	Public WithEvents Fi103 As System.Windows.Forms.MenuItem
	Public WithEvents Fi104 As System.Windows.Forms.MenuItem
	Public WithEvents Fi105 As System.Windows.Forms.MenuItem
	Public WithEvents Fi106 As System.Windows.Forms.MenuItem
	Public WithEvents Fi107 As System.Windows.Forms.MenuItem
#End Region 
End Class
