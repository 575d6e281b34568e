Option Compare Text
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Structure nuttype
        <VBFixedString(1)> Dim warn As String
        Dim nutr As Single
    End Structure
    ''' <summary>
    ''' The person (diet number; -1 while a recipe is being built), day and meal being worked on.
    ''' </summary>
    Dim diet, day, meal As Integer
    ''' <summary>
    ''' Copies person, acts, nut and eaten rows from a chosen workspace into this one, offsetting
    ''' diets by the current maximum diet and local food codes by the current maximum local code.
    ''' For example, with 3 people and local codes up to 120, imported diet 2 becomes 5 and imported
    ''' code 15 becomes 135.
    ''' </summary>
    Private Sub mnuCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCombine.Click
        Dim i As Int32, j As Integer
        Dim excp As Exception
        'check that there is room to add more foods
        cmd3.CommandText = "select max(diet) from person" 'highest existing diet in current workspace
        Try
            rs3.Close()
        Catch : End Try
        rs3 = cmd3.Execute
        ' i is the offset added to every imported diet number, so imported people follow the
        ' existing ones.
        i = rs3.Fields(0).Value
        cmd3.CommandText = "select max(code) from eaten where code<5000" 'highest local food code in current workspace
        Try
            rs3.Close()
        Catch : End Try
        rs3 = cmd3.Execute
        Try
            ' max() over no rows yields Null, which makes this assignment throw; the catch then
            ' sets j to 0. US food codes (0 or below) are no local foods either.
            j = rs3.Fields(0).Value
            If j < 0 Then j = 0
        Catch
            j = 0 'no local foods yet
        End Try
        cmd3.CommandText = "select name from person where diet=" & diet 'find the name of the person whose info we are changing in case this crashes
        Try
            rs3.Close()
        Catch : End Try
        rs3 = cmd3.Execute
        ' Close raises an error when cn6 is not open; that error is swallowed, so the connection
        ' is always closed before reopening.
        Try
            cn6.Close()
        Catch
        End Try
        Try
            OpenFileDialog1.FileName = "" 'get name of workspace containing new information to merge into the current workspace
            OpenFileDialog1.Filter = "Workspace files (*.wd8)|*.wd8"
            OpenFileDialog1.Title = "Choose Workspace to Combine" 'merge into user's current file
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                cn6.Provider = "Microsoft.Jet.OLEDB.4.0"
                cn6.Open("Data Source=" & OpenFileDialog1.FileName)
                cmd6.ActiveConnection = cn6
                rs6.Open("select max(code) from eaten where code<5000", cn6, adOpenDynamic, adLockOptimistic) 'highest local food code in workspace being imported
                Try
                    ' The combined local codes must stay below 5000, the split used for eaten
                    ' codes. With j = 4000 and an imported maximum of 1200, the sum 5200 is
                    ' refused; a Null imported maximum throws and the check is skipped.
                    If j + rs6.Fields(0).Value > 4999 Then
                        MsgBox("There are too many local foods to combine these workspaces.")
                        cn6.Close()
                        Exit Sub
                    End If
                Catch : End Try
                cmd3.CommandText = "select custom from settings"
                Try
                    rs3.Close()
                Catch : End Try
                rs3 = cmd3.Execute
                rs6.Close()
                rs6.Open("select custom from settings", cn6, adOpenDynamic, adLockOptimistic) 'check that imported workspace is custom, like current workspace
                ' Only the first settings row of each workspace is compared.
                If rs6.Fields("custom").Value <> rs3.Fields("custom").Value Then
                    MsgBox("The workspaces are not compatible; one is custom and the other is not.")
                    cn6.Close()
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Catch excp
            MsgBox(excp.Message)
            Exit Sub
        End Try
        ' Tables are copied in the order person, acts, nut, eaten, each by reopening rs6 and rs2;
        ' any error ends the merge with a message, rows already added stay in place and rs2 goes
        ' back to eaten.
        Try
            rs6.Close()
            rs6.Open("Select * From person", cn6, adOpenDynamic, adLockOptimistic)
            rs2.Close()
            rs2.Open("Select * From person", cn2, adOpenDynamic, adLockOptimistic)
            While rs6.EOF = False
                rs2.AddNew()
                rs2.Fields("diet").Value = i + rs6.Fields("diet").Value
                rs2.Fields("agesex").Value = rs6.Fields("agesex").Value
                rs2.Fields("age").Value = rs6.Fields("age").Value
                rs2.Fields("sex").Value = rs6.Fields("sex").Value
                rs2.Fields("wt").Value = rs6.Fields("wt").Value
                rs2.Fields("ht").Value = rs6.Fields("ht").Value
                rs2.Fields("name").Value = rs6.Fields("name").Value
                rs2.Fields("address").Value = rs6.Fields("address").Value
                rs2.Fields("comments").Value = rs6.Fields("comments").Value
                rs2.Update()
                rs6.MoveNext()
            End While ' people
            rs6.Close()
            rs6.Open("Select * From acts", cn6, adOpenDynamic, adLockOptimistic)
            rs2.Close()
            rs2.Open("Select * From acts", cn2, adOpenDynamic, adLockOptimistic)
            While rs6.EOF = False
                rs2.AddNew()
                rs2.Fields("diet").Value = i + rs6.Fields("diet").Value
                rs2.Fields("day").Value = rs6.Fields("day").Value
                rs2.Fields("mins").Value = rs6.Fields("mins").Value
                rs2.Fields("level").Value = rs6.Fields("level").Value
                rs2.Update()
                rs6.MoveNext()
            End While ' activities
            rs6.Close()
            rs6.Open("Select * From nut", cn6, adOpenDynamic, adLockOptimistic)
            rs2.Close()
            rs2.Open("Select * from nut", cn2, adOpenDynamic, adLockOptimistic)
            While rs6.EOF = False
                rs2.AddNew()
                ' Every imported nut row has j added to its code, whatever its range.
                rs2.Fields("code").Value = j + rs6.Fields("code").Value
                rs2.Fields("nn").Value = rs6.Fields("nn").Value
                rs2.Fields("nutr").Value = rs6.Fields("nutr").Value
                rs2.Fields("warn").Value = rs6.Fields("warn").Value
                rs2.Update()
                rs6.MoveNext()
            End While ' nutrients
            rs6.Close()
            rs6.Open("Select * From eaten", cn6, adOpenDynamic, adLockOptimistic)
            rs2.Close()
            rs2.Open("Select * from eaten", cn2, adOpenDynamic, adLockOptimistic)
            While rs6.EOF = False
                ' Rows with diet -1 are not copied, and rows with diet -2 keep -2 instead of being
                ' offset.
                If rs6.Fields("diet").Value <> -1 Then
                    rs2.AddNew()
                    If rs6.Fields("diet").Value = -2 Then
                        rs2.Fields("diet").Value = -2
                    Else
                        rs2.Fields("diet").Value = i + rs6.Fields("diet").Value
                    End If
                    ' Only codes 1 to 4999 are local and shifted by j; code 0, negative codes and
                    ' codes of 5000 or more are copied unchanged.
                    If rs6.Fields("code").Value > 0 And rs6.Fields("code").Value < 5000 Then
                        rs2.Fields("code").Value = j + rs6.Fields("code").Value
                    Else
                        rs2.Fields("code").Value = rs6.Fields("code").Value
                    End If
                    rs2.Fields("day").Value = rs6.Fields("day").Value
                    rs2.Fields("meal").Value = rs6.Fields("meal").Value
                    rs2.Fields("anum").Value = rs6.Fields("anum").Value
                    rs2.Fields("amt").Value = rs6.Fields("amt").Value
                    rs2.Fields("fname").Value = rs6.Fields("fname").Value
                    rs2.Update()
                End If
                rs6.MoveNext()
            End While ' foods
            cn6.Close() 'combination done
            ' After the copy, diet is set to 1 before doinfo runs.
            diet = 1
            doinfo()
        Catch excp
            Try
                cn6.Close()
            Catch
            End Try
            Try
                rs2.Close()
            Catch
            End Try
            rs2.Open("Select * from eaten", cn2, adOpenDynamic, adLockOptimistic)
            MsgBox("The workspaces were only partly combined: " & excp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sums grams of carbohydrate, fat, protein and alcohol per day for the current diet. It turns
    ''' them into energy shares drawn as stacked bars, with 300 pixels standing for 100%, and builds
    ''' the bars as absolutely positioned spans in an. Then it sets dowhat and navigates
    ''' WebBrowser2.
    ''' </summary>
    Private Sub mnuMacro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMacro.Click
        ' pct1 rows 0 to 3 are the four macros and row 4 is total kJ; columns 1 to 7 are days and
        ' column 0 the week. nc holds each macro's nutrient index.
        Dim nc(3) As Integer, pct1(4, 7) As Single, meanpct(3) As Single, topcorner, pct2 As Single
        n = 0
        For a = 1 To 63 'look for the 4 macros that we care about
            If nn(a) = "CHO" Then nc(0) = a : n += 1
            If nn(a) = "Fat" Then nc(1) = a : n += 1
            If nn(a) = "Prot" Then nc(2) = a : n += 1
            If nn(a) = "Alcoh" Then nc(3) = a : n += 1
        Next
        If n < 4 Then MsgBox("The 4 required nutrients are not present.") : Exit Sub
        Try
            rs2.MoveFirst()
            While rs2.EOF = False
                If rs2.Fields("diet").Value = diet Then
                    For a = 0 To 3
                        ' nutan gives the amount per 100 units, so it is scaled by amt/100: 20 per
                        ' 100 with amt 150 adds 30. A day value outside 0 to 7 throws and lands in
                        ' the "no foods" handler.
                        pct1(a, rs2.Fields("day").Value) = pct1(a, rs2.Fields("day").Value) + nutan(rs2.Fields("anum").Value, nc(a)).nutr * rs2.Fields("amt").Value / 100
                    Next
                End If
                rs2.MoveNext()
            End While
        Catch
            MsgBox("There are no foods.") : Exit Sub
        End Try
        For a = 1 To 7
            For b = 0 To 3
                ' Raw grams go into the week column before this day's values are overwritten with
                ' bar heights below; reversing the order would add pixels to grams.
                pct1(b, 0) = pct1(b, 0) + pct1(b, a)
            Next
            pct1(4, a) = 16 * pct1(0, a) + 37 * pct1(1, a) + 17 * pct1(2, a) + 29 * pct1(3, a) 'this day's total kj
            ' Example: 100 g carbohydrate, 50 fat, 60 protein, no alcohol gives 4470 kJ, so fat is
            ' 1850*300/4470 = 124 px, protein 68, alcohol 0 and carbohydrate 108. A day with no
            ' food divides 0 by 0 and its heights are skipped by the total check when drawing.
            pct1(1, a) = System.Math.Round((pct1(1, a) * 37 * 300 / pct1(4, a)), 0)
            pct1(2, a) = System.Math.Round((pct1(2, a) * 17 * 300 / pct1(4, a)), 0)
            pct1(3, a) = System.Math.Round((pct1(3, a) * 29 * 300 / pct1(4, a)), 0)
            ' Carbohydrate takes the remainder, so a day's bars always total exactly 300 pixels
            ' despite rounding.
            pct1(0, a) = 300 - pct1(1, a) - pct1(2, a) - pct1(3, a)
        Next 'now 7 days are filled in
        an = ""
        an = an & "<span style='position:absolute;left:0;top:0;height:25;font-size:20;text-align:center;width:800'><u>% Energy from macronutrients</u></span>"
        For a = 0 To 10
            ' Eleven gridlines, 30 px apart, from 50 to 350; each step is 10%.
            an = an & "<span style='position:absolute;left:130;top:" & 50 + 30 * a & ";height:1;background-color:black;width:530;font-size:1'></span>"
        Next
        ' Day columns sit at left 70+60a, from 130 to 490, each 50 wide.
        For a = 1 To 7 'day of the week
            topcorner = 50
            If pct1(4, a) > 0 Then
                pct2 = pct1(0, a) 'already added up to 300
                ' Bars stack downward from the top: green carbohydrate, red fat, blue protein,
                ' purple alcohol, with topcorner advanced past each drawn bar.
                If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:green;width:50;font-size:1'></span>" : topcorner += pct2
                pct2 = pct1(1, a)
                If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:red;width:50;font-size:1'></span>" : topcorner += pct2
                pct2 = pct1(2, a)
                If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:blue;width:50;font-size:1'></span>" : topcorner += pct2
                pct2 = pct1(3, a)
                If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:purple;width:50;font-size:1'></span>"
            End If
        Next
        pct1(4, 0) = 16 * pct1(0, 0) + 37 * pct1(1, 0) + 17 * pct1(2, 0) + 29 * pct1(3, 0) 'this table's total kj
        ' The mean is the share of the whole week's energy, not an average of daily percentages;
        ' meanpct keeps the unrounded percent while pct1 gets the rounded pixel height.
        meanpct(1) = pct1(1, 0) * 37 * 100 / pct1(4, 0)
        pct1(1, 0) = System.Math.Round((meanpct(1) * 3), 0)
        meanpct(2) = pct1(2, 0) * 17 * 100 / pct1(4, 0)
        pct1(2, 0) = System.Math.Round((meanpct(2) * 3), 0)
        meanpct(3) = pct1(3, 0) * 29 * 100 / pct1(4, 0)
        pct1(3, 0) = System.Math.Round((meanpct(3) * 3), 0)
        meanpct(0) = 100 - meanpct(1) - meanpct(2) - meanpct(3)
        pct1(0, 0) = 300 - pct1(1, 0) - pct1(2, 0) - pct1(3, 0)
        topcorner = 50
        ' Column 9 puts the mean bar at left 610, leaving the column-8 slot empty as a gap.
        a = 9 'position of the mean column
        If pct1(4, 0) > 0 Then
            pct2 = pct1(0, 0)
            If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:green;width:50;font-size:1'></span>" : topcorner += pct2
            pct2 = pct1(1, 0)
            If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:red;width:50;font-size:1'></span>" : topcorner += pct2
            pct2 = pct1(2, 0)
            If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:blue;width:50;font-size:1'></span>" : topcorner += pct2
            pct2 = pct1(3, 0)
            If pct2 > 0 Then an = an & "<span style='position:absolute;left:" & 70 + a * 60 & ";top:" & topcorner & ";height:" & pct2 & ";background-color:purple;width:50;font-size:1'></span>"
        End If
        For a = 1 To 7
            ' 95+60a is the centre of each 50-wide bar, and top 365 sits just under the 350
            ' baseline.
            an = an & "<span style='position:absolute;left:" & 95 + a * 60 & ";top:365;height:25;width:25;font-size:14'>" & a & "</span>"
        Next
        a = 9
        an = an & "<span style='position:absolute;left:" & 80 + a * 60 & ";top:365;height:25;width:25;font-size:14'>mean</span>"
        an = an & "<span style='position:absolute;left:0;top:400;height:25;font-size:14;text-align:center;width:800'>Carbohydrate: " & Math.Round(meanpct(0), 1) & "%; Fat " & Math.Round(meanpct(1), 1) & "%; Protein: " & Math.Round(meanpct(2), 1) & "%; Alcohol: " & Math.Round(meanpct(3), 1) & "%</span>"
        dowhat = "graph"
        WebBrowser2.Navigate(GetPath() & "\blank.htm")
    End Sub
End Class
