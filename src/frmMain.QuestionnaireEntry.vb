Option Compare Text

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds an empty entry form for a new questionnaire. It has one block per row of quests, and
    ''' its number is one more than the highest stored person.
    ''' </summary>
    Private Sub enterQuestion()
        Try

            ' The close is wrapped in an empty Try because rs6 may already be closed or never
            ' opened, and ADO raises an error when closing a closed recordset.
            Try
                rs6.Close()
            Catch
            End Try

            rs6.Open("select max(person) from people", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Try
                ' When people is empty, MAX returns Null, so the addition throws and the catch
                ' starts numbering at 1. For example, a max of 41 gives a proposed number of 42.
                chosenfood = rs6.Fields(0).Value + 1
            Catch
                chosenfood = 1
            End Try
            rs6.Close()
            ' For each quests row, field 0 names the inputs, field 1 is the heading text and field
            ' 5 picks the answer style.
            rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:0'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD colspan=2><U>Enter Questionnaire Data</u></td></tr>"
            an = an & "<tr><td colspan=3>For each food select the frequency per week or day as indicated, or the amount if requested, then click the 'Confirm' button. If you want to edit or review data for a previous questionnaire, enter the number and click the confirm button; the screen will then refresh with the data for you to alter.</td>"
            an = an & "<tr><td colspan=3>Questionnaire number = <input type=text id='person' value='" & chosenfood & "' MAXLENGTH=4 STYLE='width:60;background-color:lightgreen;text-align:center'></td></tr>"
            Do While Not rs6.EOF
                an = an & "<TR STYLE='background-color:lightyellow;font-weight:bold'><TD COLSPAN=2>" & rs6.Fields(1).Value & "</TD></TR>"
                an = an & "<TR WIDTH=70% STYLE='background-color:lightgreen;text-align:right'><TD>"
                ' Code 0 gives ten weekly radios (N, M, F, 1–7) and code 1 gives seven per-day
                ' radios (N, 1–6). Code 2 gives a grams text box. Any other value leaves the first
                ' cell empty but still adds the size radios.
                Select Case rs6.Fields(5).Value
                    Case 0
                        ' All buttons for one food share the name from field 0, so the browser
                        ' allows only one choice per food. N is pre-checked as the default.
                        an = an & "N:<INPUT TYPE=RADIO CHECKED NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " M:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " F:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 1:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 2:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 3:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 4:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 5:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 6:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 7:<INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                    Case 1
                        an = an & "Per day: N <INPUT TYPE=RADIO CHECKED NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 1 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 2 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 3 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 4 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 5 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                        an = an & " 6 <INPUT TYPE=RADIO NAME='" & rs6.Fields(0).Value & "'>|"
                    Case 2
                        ' The amount box starts empty, unlike the radio styles, which always have
                        ' a default.
                        an = an & "Amount/week: <INPUT TYPE=TEXT NAME='" & rs6.Fields(0).Value & "' MAXLENGTH=4 STYLE='width:60;background-color:lightgreen;text-align:center'> grams"
                End Select
                an = an & "</TD><TD STYLE='text-align:right'>"
                ' The size radios use the name "S" plus field 0, which makes them a separate group
                ' from the frequency radios. M is pre-checked. Amount rows get no size choice.
                If rs6.Fields(5).Value <> 2 Then
                    an = an & "S <INPUT TYPE=RADIO NAME='S" & rs6.Fields(0).Value & "'>"
                    an = an & " M <INPUT TYPE=RADIO NAME='S" & rs6.Fields(0).Value & "' CHECKED>"
                    an = an & " L <INPUT TYPE=RADIO NAME='S" & rs6.Fields(0).Value & "'>"
                End If
                an = an & "</TD></TR>"
                rs6.MoveNext()
            Loop
            an = an & "</TABLE>"
            ' WebBrowser.Navigate returns before the page has loaded, so the markup and this flag
            ' must already be in place when it is called.
            dowhat = "questdata"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            ' Any failure lands here: no open connection, a missing table, or a missing field.
            ' Because the failure stops before dowhat is set, a half-built string in an is not
            ' flagged as ready.
            MsgBox("A database needs to be opened and a questionnaire designed first.")
        End Try

    End Sub

    Private Sub mnuEntquest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEntquest.Click
        enterQuestion()
    End Sub

    ''' <summary>
    ''' Rebuilds the entry form for questionnaire wantno with its stored answers checked or filled
    ''' in, so a previous entry can be reviewed or altered.
    ''' </summary>
    Private Sub enterQuestion2(ByVal wantno As Integer)

        ' Index 0 is never used. The loops run from 1 to 100, so at most the first 100 questions
        ' are shown; each stops early at the end of its rows.
        Dim n(100) As Integer
        Dim t(100) As String

        ' This is assigned before the lookup, so the number is updated even when no such
        ' questionnaire exists.
        chosenfood = wantno

        Try
            rs6.Close()
        Catch
        End Try


        rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        ' Question styles and headings are copied out first because rs6 is reused for the people
        ' query below. A heading that cannot be converted to String is caught and leaves that
        ' entry Nothing, which renders as empty.
        For a = 1 To 100
            If rs6.EOF Then Exit For
            n(a) = rs6.Fields(5).Value
            Try
                t(a) = rs6.Fields(1).Value
            Catch
            End Try
            rs6.MoveNext()
        Next a


        an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:0'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD><U>Enter Questionnaire Data</u></td></tr>"
        an = an & "<tr><td colspan=3>For each food select the frequency per week or day as indicated, or the amount if requested, then click the 'Confirm' button. If you want to edit or review data for a previous questionnaire, enter the number and click the confirm button; the screen will then refresh with the data for you to alter.</td>"
        an = an & "<tr><td colspan=3>Questionnaire number = <input type=text id='person' value='" & chosenfood & "' MAXLENGTH=4 STYLE='width:60;background-color:lightgreen;text-align:center'></td></tr>"

        rs6.Close()
        ' Row a of this result is paired with question a by position alone. The answers only line
        ' up if people rows come back in the same order as the quests rows.
        rs6.Open("select * from people where person=" & wantno, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

        ' No row for this number means no page is loaded. The message is shown, and dowhat keeps
        ' its previous value (an already holds the new heading rows).
        If rs6.EOF Then
            MsgBox("There is no such questionnaire.")
            Exit Sub
        End If

        For a = 1 To 100
            If rs6.EOF Then Exit For
            ' Unlike enterQuestion, inputs are named by position a rather than by quests field 0.
            an = an & "<TR STYLE='background-color:lightyellow;font-weight:bold'><TD COLSPAN=2>" & t(a) & "</TD></TR>"
            an = an & "<TR WIDTH=70% STYLE='background-color:lightgreen;text-align:right'><TD>"
            Select Case n(a)
                Case 0
                    an = an & "N:<INPUT TYPE=RADIO "
                    ' Option Compare Text makes these string tests case-insensitive, so a stored
                    ' "n" checks N. If freq matches no option, no button in the group is checked.
                    If rs6.Fields("freq").Value = "N" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "M:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "M" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "F:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "F" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "1:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "1" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "2:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "2" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "3:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "3" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "4:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "4" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "5:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "5" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "6:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "6" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & "7:<INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "7" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                Case 1
                    an = an & "Per day: N <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "N" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 1 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "1" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 2 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "2" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 3 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "3" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 4 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "4" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 5 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "5" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                    an = an & " 6 <INPUT TYPE=RADIO "
                    If rs6.Fields("freq").Value = "6" Then
                        an = an & "CHECKED"
                    End If
                    an = an & " NAME='" & a & "'>|"
                Case 2
                    ' The stored freq goes back into the box as its value. For example, 250 gives
                    ' value='250'.
                    an = an & "Amount/week: <INPUT TYPE=TEXT NAME='" & a & "' value='" & rs6.Fields("freq").Value
                    an = an & "' MAXLENGTH=4 STYLE='width:60;background-color:lightgreen;text-align:center'> grams"
            End Select
            an = an & "</TD><TD STYLE='text-align:right'>"
            If Not n(a) = 2 Then
                an = an & " S <INPUT TYPE=RADIO NAME='S" & a & "' "
                ' Stored bors values 0, 1 and 2 check S, M and L respectively. Any other value
                ' leaves the size group unchecked.
                If rs6.Fields("bors").Value = 0 Then an = an & "checked"
                an = an & ">"
                an = an & " M <INPUT TYPE=RADIO NAME='S" & a & "' "
                If rs6.Fields("bors").Value = 1 Then an = an & "checked"
                an = an & ">"
                an = an & " L <INPUT TYPE=RADIO NAME='S" & a & "' "
                If rs6.Fields("bors").Value = 2 Then an = an & "checked"
                an = an & ">"
            End If
            an = an & "</TD></TR>"
            ' Advances the people row in step with a, keeping it paired with the next question.
            rs6.MoveNext()
        Next a
        an = an & "</TABLE>"
        dowhat = "questdata"
        ' As in enterQuestion, an and dowhat are set before this call, because navigation finishes
        ' asynchronously.
        WebBrowser2.Navigate(GetPath() & "\blank.htm")

    End Sub

End Class
