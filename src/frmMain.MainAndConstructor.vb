' Gives the program its entry point and builds the form's shared state before the designer
' controls exist. Main starts the message loop on the default instance. The constructor sizes the
' field arrays and creates six Connection/Recordset/Command triples, then registers the instance
' as the default form before calling InitializeComponent. Dispose releases the designer's
' component container, and the remaining fields hold menu items and compatibility menu arrays that
' Handles clauses elsewhere in the class bind to.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic


Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    <STAThread()>
    Public Shared Sub Main()
        ' My.Forms builds the default instance on first access, and the message loop runs until
        ' that form closes.
        Application.Run(My.Forms.frmMain)
    End Sub

    ''' <summary>
    ''' The field arrays and ADO objects are built before InitializeComponent, so they already exist
    ''' when control events start firing during designer setup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' An upper bound of 3423 gives 3424 elements, indices 0 to 3423, and ord and findcode
        ' share that size.
        nut = New nuttype(3423) {}
        ord = New Integer(3423) {}
        ' The 63-bound arrays are indexed by nutrient number: frmMain_Load fills nn, uni and dec
        ' for 1 to 63, so index 0 is left unset.
        nun = New Integer(63) {}
        ' This is only a starting value, since dosettings replaces rda with the settings row's
        ' value once a workspace is read.
        rda = -1
        findcode = New Integer(3423) {}
        tot = New Single(63) {}
        nn = New String(63) {}
        uni = New String(63) {}
        dec = New Integer(63) {}
        ' getdrvs writes only drv(1) to drv(21), so index 0 stays 0.
        drv = New Single(21) {}
        ' frmMain_Load puts the six meal names in nmeal(1) to nmeal(6).
        nmeal = New String(6) {}
        ' Every triple must exist before any handler runs, because doinfo tests cn3.State and
        ' dosettings opens rs2 on cn2 without creating them.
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
        ' Only the first constructed form can claim the default instance, and a later one leaves
        ' it unchanged.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' Main is declared in frmMain, so this test holds for this form. If EntryPoint
                    ' is Nothing, the call throws, the Catch discards the error, and no default
                    ' instance is set.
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
        ' When Disposing is False, the call comes from finalization and the component container is
        ' not touched, because its members may already be gone.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Form dispose runs on both paths, so the window handle and child controls are
        ' always released.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' Each MenuItemArray groups several menu items under one name, so a single handler receives
    ''' events for the whole group and tells the items apart by their index.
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
    ''' These single menu items are wired by WithEvents, and replacing one at run time moves its
    ''' Handles bindings to the new object.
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
