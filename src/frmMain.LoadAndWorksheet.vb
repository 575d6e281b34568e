Option Compare Text
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the reference data in the data folder p beside the program, loads the nutrient
    ''' names, fills the combo boxes and shows the welcome page.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        datafolder = GetPath() & "\p"
        FileOpen(1, datafolder & "\windiets.wdn", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 5)
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\windiets.mdb"
        cn.Open()
        cmd.ActiveConnection = cn
        cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\dietprod.mdb;Persist Security Info=False"
        cn5.Open()
        cmd5.ActiveConnection = cn5
        cmd.CommandText = "select * from nuts"
        rs = cmd.Execute()
        For a = 1 To 63
            nn(a) = rs.Fields("nutname").Value
            uni(a) = rs.Fields("unit").Value
            dec(a) = rs.Fields("dec").Value
            rs.MoveNext()
        Next
        nmeal(1) = "Breakfast"
        nmeal(2) = "Mid-morning"
        nmeal(3) = "Lunch"
        nmeal(4) = "Mid-afternoon"
        nmeal(5) = "Evening meal"
        nmeal(6) = "Late evening"
        lan = "english"
        en.Checked = True
        trueversion = 2
        Me.Tag = Me.Text
        numtab = 2
        For a = 1 To 14
            nun(a) = a
        Next
        day = 1
        meal = 1
        ComboBox1.Items.AddRange(New Object() {"UK foods", "US foods", "Local foods", "Global foods"})
        ComboBox1.SelectedIndex = 0
        For a = 1 To 21
            ComboBox2.Items.Add(nn(a))
        Next
        ComboBox2.SelectedIndex = 0
        For a = 1 To 7
            ComboBox3.Items.Add("Day " & a)
        Next
        For a = 1 To 6
            ComboBox4.Items.Add(nmeal(a))
        Next
        mnuChpass.Enabled = False
        mnuUpdiet.Enabled = False
        mnuEdprods.Enabled = False
        mnuRefine.Enabled = False
        mnuLocglob.Enabled = False
        mnuDown.Enabled = False
        mnufdtables.Enabled = False
        mnuFried.Enabled = True
        mnuKind.Enabled = True
        dowelcom()
    End Sub

    ''' <summary>
    ''' Writes an into WebBrowser1 for the pages it shows and puts it in front of WebBrowser2.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Select Case dowhat
            Case "list", "abbs", "adfind", "assist", "fdtables", "sql"
                WebBrowser1.Document.DomDocument.body.innerHTML = an
                WebBrowser2.Visible = False
                WebBrowser1.Visible = True
                Button2.Visible = (dowhat = "fdtables" Or dowhat = "sql")
                Timer2.Enabled = Not Button2.Visible
        End Select
    End Sub

    ''' <summary>
    ''' Every page of WebBrowser2 brings it back in front of WebBrowser1.
    ''' </summary>
    Private Sub WebBrowser2_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser2.Navigating
        WebBrowser1.Visible = False
        WebBrowser2.Visible = True
    End Sub

    Private Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the workspace's settings row and analysis layout. A new workspace (x = 0) is given
    ''' the kind chosen from the menu; an opened one (x = 1) says its own kind.
    ''' </summary>
    Private Sub dosettings(ByVal x As Integer)
        rs2.Open("Select * from settings", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        If x = 0 Then
            rs2.Fields("custom").Value = custom
            rs2.Update()
        Else
            custom = rs2.Fields("custom").Value
        End If
        ' A custom workspace sets day and meal by number (Button1), the others by the lists.
        TextBox4.Visible = custom
        TextBox5.Visible = custom
        Button1.Visible = custom
        ComboBox3.Visible = Not custom
        ComboBox4.Visible = Not custom
        Button3.Visible = Not custom
        Button5.Visible = Not custom
        sens = rs2.Fields("sens").Value
        satsens = rs2.Fields("satsens").Value
        nmessens = rs2.Fields("nmessens").Value
        fibsens = rs2.Fields("fibsens").Value
        n1 = rs2.Fields("n1").Value
        n2 = rs2.Fields("n2").Value
        exch = rs2.Fields("exch").Value
        fac = rs2.Fields("fac").Value
        rda = rs2.Fields("rda").Value
        mnuOrder.Checked = rs2.Fields("order").Value
        mnuPersonadd.Checked = rs2.Fields("person").Value
        rs2.Close()
        rs2.Open("Select * from nutorder", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        numtab = 0
        Do While Not rs2.EOF
            numtab = numtab + 1
            nun(numtab) = rs2.Fields("field1").Value
            rs2.MoveNext()
        Loop
        numtab = numtab \ 7
        rs2.Close()
        ' The reference values of the workspace's first person.
        rs2.Open("Select * from person order by diet", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        getdrvs(rs2.Fields("agesex").Value)
        rs2.Close()
        day = 1
        meal = 1
        mnuAnal.Enabled = True
        mnuSet.Enabled = True
        For Each item As MenuItem In New MenuItem() {mnuCombine, mnuAddpers, mnuFindpers, mnuEditPerson, mnuDel, mnuNewrcpfi, mnuSelrcpfi, mnuAddlocal, mnuEditlocal, mnuAddrda, mnuRdaedit, mnuOpendiet, mnuSavediet, mnuActopen, mnuActsave, mnuAct, mnuSavint, mnuSpread, mnuCreate}
            item.Enabled = True
        Next
        ' Diet and activity files hold days 1-7 and meals 1-6, which a custom workspace does not keep.
        mnuStandard.Visible = Not custom
    End Sub

    ''' <summary>
    ''' The worksheet: the foods of the current diet, day and meal (of the recipe when diet = -1)
    ''' in WebBrowser1. Each food's commands write d, n or w and its id into the span chg, which
    ''' Timer2 reads.
    ''' </summary>
    Private Sub doinfo()
        ' With no workspace open there is no worksheet to show.
        If cn3.State = ObjectStateEnum.adStateClosed Then Exit Sub
        If diet = -1 Then
            cmd3.CommandText = "select * from eaten where diet=-1 order by id"
            an = "Recipe: " & recipename
        Else
            cmd3.CommandText = "select * from eaten where diet=? and day=? and meal=? order by id"
            If custom Then an = "Day " & day & " - Meal " & meal Else an = "Day " & day & " - " & nmeal(meal)
        End If
        Try
            rs3.Close()
        Catch
        End Try
        rs3 = cmd3.Execute(, New Object() {diet, day, meal})
        an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=5><U>" & an & "</U></TD></TR>"
        Do While Not rs3.EOF
            an = an & "<TR><TD>" & rs3.Fields("fname").Value & "</TD><TD ALIGN=RIGHT>" & rs3.Fields("amt").Value & " g</TD>"
            an = an & "<TD><input type=button value='Delete' onclick='document.getElementById(""chg"").innerHTML=""d" & rs3.Fields("id").Value & """'></TD>"
            an = an & "<TD><input type=button value='Rename' onclick='document.getElementById(""chg"").innerHTML=""n" & rs3.Fields("id").Value & """'></TD>"
            an = an & "<TD><input type=button value='Weight' onclick='document.getElementById(""chg"").innerHTML=""w" & rs3.Fields("id").Value & """'></TD></TR>"
            rs3.MoveNext()
        Loop
        an = an & "</TABLE><span id='chg' style='visibility:hidden'></span>"
        partword = ""
        dowhat = "list"
        ' Timer2 would read the old page's command; WebBrowser1_DocumentCompleted turns it on again.
        Timer2.Enabled = False
        WebBrowser1.Navigate(GetPath() & "\blank.htm")
    End Sub

    ''' <summary>
    ''' Fills drv(1..21) with the dietary reference values of an age/sex group; 0 means none.
    ''' </summary>
    Private Sub getdrvs(ByVal agesex As Integer)
        Dim i As Integer
        cmd.CommandText = "select * from drvs where agesex=?"
        rs.Close()
        rs = cmd.Execute(, New Object() {agesex})
        For i = 1 To 21
            drv(i) = rs.Fields("d" & i).Value
        Next
    End Sub
End Class
