Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic


Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Windows Forms and the ActiveX-based WebBrowser controls need a single-threaded apartment, so
    ''' the entry point must carry this attribute or the browsers can fail to start.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' The form's default instance is created through My.Forms on first access. Application.Run
        ' then pumps messages until that form closes, and closing it ends the program.
        Application.Run(My.Forms.frmMain)
    End Sub

    ''' <summary>
    ''' The field arrays and ADO objects are built before InitializeComponent, so they already exist
    ''' when control events start firing during designer setup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' nut, ord and findcode all have upper bound 3423, giving 3424 slots (0 to 3423) each. Any
        ' index that is valid in one of them is valid in the other two.
        nut = New nuttype(3423) {}
        ord = New Integer(3423) {}
        ' nun, tot, nn, uni and dec all have upper bound 63, giving 64 slots each. Loops over 0 to
        ' 63 fit all five arrays.
        nun = New Integer(63) {}
        ' rda starts at -1 instead of the default 0, a value that no zero-based array index can
        ' take.
        rda = -1
        findcode = New Integer(3423) {}
        tot = New Single(63) {}
        nn = New String(63) {}
        uni = New String(63) {}
        dec = New Integer(63) {}
        ' drv has 22 slots (0 to 21) and nmeal has 7 slots (0 to 6).
        drv = New Single(21) {}
        nmeal = New String(6) {}
        ' Six independent Connection, Recordset and Command triples are created here, but none is
        ' opened. Each connection must be opened with a connection string before its recordset or
        ' command can run against it.
        cn = New ADODB.Connection
        rs = New ADODB.Recordset
        cmd = New ADODB.Command
        cn2 = New ADODB.Connection
        rs2 = New ADODB.Recordset
        cmd2 = New ADODB.Command
        cn3 = New ADODB.Connection
        rs3 = New ADODB.Recordset
        cmd3 = New ADODB.Command
        cn4 = New ADODB.Connection
        rs4 = New ADODB.Recordset
        cmd4 = New ADODB.Command
        cn5 = New ADODB.Connection
        rs5 = New ADODB.Recordset
        cmd5 = New ADODB.Command
        cn6 = New ADODB.Connection
        rs6 = New ADODB.Recordset
        cmd6 = New ADODB.Command
        ' Only the first instance can become the VB6-style default instance. Later instances leave
        ' m_vb6FormDefInstance unchanged.
        If m_vb6FormDefInstance Is Nothing Then
            ' When m_InitializingDefInstance is set, this instance is being built as the default
            ' one and is recorded as such without any further check.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' GetExecutingAssembly().EntryPoint returns Nothing for an assembly without an
                ' entry point. Reading DeclaringType would then throw, and the empty Catch
                ' swallows that so construction continues.
                Try
                    ' Main is declared in this class, so when this assembly is the executable, the
                    ' first frmMain constructed becomes the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call and False when called from a
        ' finalizer. Managed components are therefore released only in the explicit case.
        If Disposing Then
            ' components stays Nothing when the designer has no container-owned components, so it
            ' is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, whether or not Disposing is set, so the form's own resources
        ' are released in both paths.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' A MenuItemArray groups several MenuItems under one name with an index per item, as VB6 menu
    ''' control arrays did. One handler serves every item and reads the index to tell which item was
    ''' clicked.
    ''' </summary>
    Public WithEvents mnuAn As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuBoys As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuCh2 As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExp As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpa As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpb As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpba As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpbf As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpbj As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpbn As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpc As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpca As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpd As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpda As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpf As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpif As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpj As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpm As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpma As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpmc As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpme As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpo As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpp As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpq As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpse As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpsn As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuExpw As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuFd As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuFi As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuHe As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuMen As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuMs As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuNtr As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuO As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuOpt As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuOwn As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuRes As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuVi As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuVi2 As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuVi3 As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuView As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuWomen As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnugirls As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    Public WithEvents mnuq As Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray
    ''' <summary>
    ''' These are single menu items rather than arrays, so each one needs its own handler.
    ''' </summary>
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuNotes As System.Windows.Forms.MenuItem
    Public WithEvents mnuRecipe As System.Windows.Forms.MenuItem
    Public WithEvents mnuV As System.Windows.Forms.MenuItem
    Public WithEvents mnumealtab As System.Windows.Forms.MenuItem
    Public WithEvents mnudaytab As System.Windows.Forms.MenuItem
    Public WithEvents mnuAnal As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
End Class
