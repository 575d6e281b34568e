Option Compare Text

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents mnuCereals As System.Windows.Forms.MenuItem
    Public WithEvents Fi1 As System.Windows.Forms.MenuItem
    Public WithEvents Fi2 As System.Windows.Forms.MenuItem
    Public WithEvents Fi3 As System.Windows.Forms.MenuItem
    Public WithEvents Fi4 As System.Windows.Forms.MenuItem
    Public WithEvents Fi5 As System.Windows.Forms.MenuItem
    Public WithEvents Fi6 As System.Windows.Forms.MenuItem
    Public WithEvents Fi7 As System.Windows.Forms.MenuItem
    Public WithEvents Fi8 As System.Windows.Forms.MenuItem
    Public WithEvents Fi9 As System.Windows.Forms.MenuItem
    Public WithEvents Fi10 As System.Windows.Forms.MenuItem
    Public WithEvents Fi11 As System.Windows.Forms.MenuItem
    Public WithEvents Fi12 As System.Windows.Forms.MenuItem
    Public WithEvents Fi13 As System.Windows.Forms.MenuItem
    Public WithEvents mnuMilk As System.Windows.Forms.MenuItem
    Public WithEvents mnuFiEgg As System.Windows.Forms.MenuItem
    Public WithEvents mnuFiVeg As System.Windows.Forms.MenuItem
    Public WithEvents mnuFiFruit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFifoods As System.Windows.Forms.MenuItem
    Public WithEvents Fi14 As System.Windows.Forms.MenuItem
    Public WithEvents Fi15 As System.Windows.Forms.MenuItem
    Public WithEvents Fi16 As System.Windows.Forms.MenuItem
    Public WithEvents Fi17 As System.Windows.Forms.MenuItem
    Public WithEvents Fi18 As System.Windows.Forms.MenuItem
    Public WithEvents Fi19 As System.Windows.Forms.MenuItem
    Public WithEvents Fi20 As System.Windows.Forms.MenuItem
    Public WithEvents Fi21 As System.Windows.Forms.MenuItem
    Public WithEvents Fi22 As System.Windows.Forms.MenuItem
    Public WithEvents Fi23 As System.Windows.Forms.MenuItem
    Public WithEvents Fi24 As System.Windows.Forms.MenuItem
    Public WithEvents Fi25 As System.Windows.Forms.MenuItem
    Public WithEvents Fi26 As System.Windows.Forms.MenuItem
    Public WithEvents Fi27 As System.Windows.Forms.MenuItem
    Public WithEvents Fi28 As System.Windows.Forms.MenuItem
    Public WithEvents Fi29 As System.Windows.Forms.MenuItem
    Public WithEvents Fi30 As System.Windows.Forms.MenuItem
    Public WithEvents Fi31 As System.Windows.Forms.MenuItem
    Public WithEvents Fi32 As System.Windows.Forms.MenuItem
    Public WithEvents Fi33 As System.Windows.Forms.MenuItem
    Public WithEvents Fi34 As System.Windows.Forms.MenuItem
    Public WithEvents Fi35 As System.Windows.Forms.MenuItem
    Public WithEvents Fi36 As System.Windows.Forms.MenuItem
    Public WithEvents Fi37 As System.Windows.Forms.MenuItem
    Public WithEvents Fi38 As System.Windows.Forms.MenuItem
    Public WithEvents Fi39 As System.Windows.Forms.MenuItem
    Public WithEvents Fi40 As System.Windows.Forms.MenuItem
    Public WithEvents Fi41 As System.Windows.Forms.MenuItem
    Public WithEvents Fi42 As System.Windows.Forms.MenuItem
    Public WithEvents Fi43 As System.Windows.Forms.MenuItem
    Public WithEvents Fi44 As System.Windows.Forms.MenuItem
    Public WithEvents Fi45 As System.Windows.Forms.MenuItem
    Public WithEvents Fi46 As System.Windows.Forms.MenuItem
    Public WithEvents Fi47 As System.Windows.Forms.MenuItem
    Public WithEvents Fi48 As System.Windows.Forms.MenuItem
End Class
