Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the ingredients of the recipe being built or edited (diet -1) on the worksheet.
    ''' </summary>
    Private Sub mnuListrec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuListrec.Click
        If diet = -1 Then
            doinfo()
        Else
            MsgBox("You must find a recipe or create a new one first.")
        End If
    End Sub

    ''' <summary>
    ''' Leaves the recipe for the person's diet, day and meal that New recipe or Find recipe kept
    ''' in previousdiet, and turns back on the controls they turned off.
    ''' </summary>
    Private Sub mnuExrecip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExrecip.Click
        If diet <> -1 Then Exit Sub
        diet = previousdiet
        ComboBox3.Enabled = True
        ComboBox4.Enabled = True
        Button3.Enabled = True
        Button5.Enabled = True
        mnuDay.Enabled = True
        mnuWeek.Enabled = True
        mnuActanal.Enabled = True
        doinfo()
    End Sub

    ''' <summary>
    ''' The food label of the saved recipe: its nutrients per 100 g, worked from its ingredients,
    ''' cooked weight and kept percentages as Use recipe works them, in the block tableout. Confirm
    ''' turns the label into an analysis page; Save as interactive, Food label saves the page.
    ''' </summary>
    Private Sub mnuLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLabel.Click
        Dim labnuts() As Integer = {1, 6, 24, 27, 2, 3, 5, 21}
        Dim labnames() As String = {"Energy", "Protein", "Carbohydrate", "of which sugars", "Fat", "of which saturates", "Fibre", "Sodium"}
        Dim w As Single, watcont As Integer
        Dim i, code As Integer
        Dim rsr As ADODB.Recordset
        Try
            cmd4.ActiveConnection = cn4
            ' No recipe row (recipeno 0: none found or saved) throws at the read of water.
            cmd4.CommandText = "select water from recipes where r=?"
            rsr = cmd4.Execute(, New Object() {recipeno})
            watcont = rsr.Fields("water").Value
            For i = 1 To 63
                tot(i) = 0
            Next
            cmd4.CommandText = "select * from recs where r=?"
            rsr = cmd4.Execute(, New Object() {recipeno})
            Do While Not rsr.EOF
                ' As in Use recipe: above 20000 glob, from 1 to 20000 foods, 0 or below usa.
                code = rsr.Fields("c").Value
                If code > 20000 Then
                    cmd.CommandText = "select anum from glob where code=?"
                ElseIf code > 0 Then
                    cmd.CommandText = "select anum from foods where code=?"
                Else
                    cmd.CommandText = "select anum from usa where code=?"
                End If
                rs.Close()
                rs = cmd.Execute(, New Object() {code})
                For i = 1 To 63
                    tot(i) = tot(i) + nutan(rs.Fields("anum").Value, i).nutr * rsr.Fields("w").Value / 100
                Next
                w = w + rsr.Fields("w").Value
                rsr.MoveNext()
            Loop
            ' Per 100 g of the raw mix, then of the cooked weight; water first loses what cooking
            ' took off.
            For i = 1 To 63
                tot(i) = tot(i) / w * 100
                If i = 22 Then tot(i) = tot(i) - (100 - watcont)
                tot(i) = tot(i) * 100 / watcont
            Next
            cmd4.CommandText = "select * from alters where r=?"
            rsr = cmd4.Execute(, New Object() {recipeno})
            Do While Not rsr.EOF
                tot(rsr.Fields("m").Value) = tot(rsr.Fields("m").Value) * rsr.Fields("p").Value / 100
                rsr.MoveNext()
            Loop
        Catch
            MsgBox("You must find a recipe or create a new one and save it first.")
            Exit Sub
        End Try
        an = "<DIV ID='tableout'><TABLE CELLSPACING=0 ALIGN=CENTER STYLE='border:2 solid black;font-size:14;background-color:white;padding:4'>"
        an &= "<TR><TD COLSPAN=2 STYLE='font-size:18'><B>" & recipename & "</B></TD></TR>"
        an &= "<TR STYLE='border-bottom:2 solid black'><TD><B>Nutrition information</B></TD><TD ALIGN=RIGHT><B>per 100 g</B></TD></TR>"
        an &= "<TR><TD>" & labnames(0) & "</TD><TD ALIGN=RIGHT>" & Math.Round(tot(1), dec(1)) & " " & uni(1) & " / " & Math.Round(tot(1) / 4.184) & " kcal</TD></TR>"
        For i = 1 To 7
            an &= "<TR><TD>" & labnames(i) & "</TD><TD ALIGN=RIGHT>" & Math.Round(tot(labnuts(i)), dec(labnuts(i))) & " " & uni(labnuts(i)) & "</TD></TR>"
        Next
        an &= "</TABLE></DIV><P ALIGN=CENTER STYLE='font-size:12'>Click 'Confirm' to turn the label into an analysis page that you can copy, print or save, or save it with File, Save as interactive, Food label.</P>"
        dowhat = "label"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub
End Class
