Option Compare Text
Imports ADODB
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '########## Commands Menu #########################################
    Private Sub mnuWebquest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWebquest.Click
        ' Clearing the name makes the dialog start empty rather than showing the last export path.
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm"
        SaveFileDialog1.Title = "Save Questionnaire as HTML"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim k As Integer
            ' The extension is swapped only when the last dot lies after the last backslash:
            ' "C:\q\diet.txt" becomes "C:\q\diet.htm", while "C:\my.dir\diet" gets ".htm"
            ' appended.
            k = InStrRev(SaveFileDialog1.FileName, ".")
            If k = 0 Or k < InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName + ".htm"
            Else
                SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, k - 1) + ".htm"
            End If
            Try
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' The recordset is reused across exports; closing one that is not open raises
                    ' an error, which is ignored so the open below always starts fresh.
                    rs6.Close()
                Catch

                End Try
                ' Column layout assumed below: field 1 food name, fields 3 and 4 multiplied into
                ' the portion, field 5 the question type, fields 6 onward nutrient amounts per 100
                ' g.
                rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Dim r As Integer
                ' r is the last field index, so there are r - 5 nutrients: with 10 fields, r = 9
                ' and columns 6 to 9 become JavaScript indices 1 to 4.
                r = rs6.Fields.Count - 1
                Dim tt As String

                n = 0
                tt = "<SCRIPT>" & vbCrLf
                tt = tt & "siz=new Array()" & vbCrLf
                tt = tt & "fr=new Array()" & vbCrLf
                tt = tt & "typ=new Array()" & vbCrLf
                tt = tt & "por=new Array()" & vbCrLf
                tt = tt & "wt=new Array()" & vbCrLf
                tt = tt & "tot=new Array()" & vbCrLf
                ' Defaults cover one index per quests row: medium size factor 1, frequency 0 and
                ' weight 0, matching the radio buttons that start checked.
                tt = tt & "for(a=0;a<" & rs6.RecordCount & ";a++){siz[a]=1;fr[a]=0;wt[a]=0}" & vbCrLf
                tt = tt & "nut=new Array()" & vbCrLf
                tt = tt & "nn=new Array()" & vbCrLf
                tt = tt & "uni=new Array()" & vbCrLf
                For b = 6 To r
                    ' Str puts a leading space before non-negative numbers, so Mid from position 2
                    ' strips it: Str(1) gives " 1", written as "1". Column b maps to index b - 5,
                    ' so column 6 is nn[1].
                    tt = tt & "nn[" & Mid(Str(b - 5), 2, Len(Str(b - 5)) - 1) & "]='" & rs6.Fields(b).Name & "';" & vbCrLf
                    Dim w As String
                    w = ""
                    ' w stays empty when no name matches, and a later match overwrites an earlier
                    ' one.
                    For a = 1 To 63
                        If RTrim(nn(a)) = rs6.Fields(b).Name Then w = uni(a)
                    Next

                    tt = tt & "uni[" & Mid(Str(b - 5), 2, Len(Str(b - 5)) - 1) & "]='" & w & "';" & vbCrLf
                Next
                tt = tt & "q=new Array()" & vbCrLf
                For a = 1 To r - 5
                    tt = tt + "nut[" + Mid(Str(a), 2, Len(Str(a)) - 1) + "]=new Array()" + vbCrLf
                Next
                ' output() zeroes every nutrient total, then rebuilds both result tables from
                ' scratch, so it can be clicked repeatedly.
                tt = tt & "function output(){temp = '';"
                tt = tt & "for(a=1;a<" & r - 5 + 1 & ";a++){tot[a]=0};"
                tt = tt & "temp = temp + '<TABLE><TR ALIGN=CENTER><TD>Food</TD><TD WIDTH=15%>Per week</TD><TD WIDTH=15%>Portion</TD><TD WIDTH=15%>g/day</TD></TR>';"
                tt = tt & "for(a=0;a<n;a++){temp = temp + '<TR ALIGN=CENTER><TD ALIGN=LEFT>'+q[a]+'</TD>';"
                ' Types 0 and 1 derive grams per day as portion × size factor × times per week /
                ' 7; portion 150, size 1.3 and 3 per week give 83.57, shown as 84. Type 2 keeps
                ' the weight its text box set. typ and por are quoted strings, which JavaScript
                ' coerces here.
                tt = tt & "if(typ[a]<2){wt[a]=por[a]*siz[a]*fr[a]/7};"
                tt = tt & "temp = temp + '<TD>'+fr[a]+'</TD><TD>'+siz[a]+'</TD>';"
                tt = tt & "temp = temp + '<TD>'+Math.round(wt[a])+'</TD>'};"
                tt = tt & "temp = temp + '</TR></TABLE>';"
                ' Nutrient values are per 100 g, so each food adds wt × value / 100: 84 g of a
                ' food with 20 per 100 g adds 16.8.
                tt = tt & "for(a=1;a<" & r - 5 + 1 & ";a++){for(b=0;b<n;b++){tot[a]=tot[a]+(wt[b]*nut[a][b]/100)}};"
                tt = tt & "temp = temp + '<TABLE>';"
                ' Totals are rounded to two decimals by scaling by 100, rounding and dividing
                ' back.
                tt = tt & "for(a=1;a<" & r - 5 + 1 & ";a++){temp = temp + '<TR><TD>'+nn[a]+'</TD><TD>'+uni[a]+'</TD><TD>'+Math.round(tot[a]*100)/100+'</TD></TR>'};"
                tt = tt & "temp = temp + '</TABLE>';"
                tt = tt & "document.getElementById('analysis').innerHTML=temp}" & vbCrLf

                ' an accumulates the page body while tt accumulates the script; both are joined
                ' only when the file is written.
                an = "<H4 ALIGN=CENTER>FOOD FREQUENCY QUESTIONNAIRE</H4><P>For each food select the frequency per week or day as indicated, or the amount if requested, then click the 'Output' button for the analysis.</P><TABLE WIDTH=100%>"
                While rs6.EOF = False
                    For b = 1 To r - 5
                        ' nut[b][n] holds nutrient b for food n, written as a bare JavaScript
                        ' literal from column 5 + b; a Null amount is written as 0.
                        tt = tt & "nut[" & Mid(Str(b), 2, Len(Str(b)) - 1) & "][" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=" & If(IsDBNull(rs6(5 + b).Value), 0, rs6(5 + b).Value) & vbCr & vbLf
                    Next
                    ' Appending an empty string turns a Null name into text, and escaping single
                    ' quotes keeps the name inside its quoted JavaScript literal.
                    tt = tt & "q[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]='" & Replace(rs6(1).Value & "", "'", "\'") & "'" & vbCr & vbLf
                    tt = tt & "typ[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]='" & rs6(5).Value & "'" & vbCr & vbLf
                    tt = tt & "por[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]='" & rs6(3).Value * rs6(4).Value & "'" & vbCr & vbLf
                    an = an & "<TR STYLE='background-color:lightyellow;font-weight:bold'><TD COLSPAN=2>" & rs6(1).Value & "</TD></TR>"

                    an = an & "<TR WIDTH=70% STYLE='background-color:lightgreen;text-align:right'><TD>"
                    ' Type 0 offers weekly frequencies (N 0, M 0.25, F 0.5, then 1 to 7 per week);
                    ' type 1 offers counts per day stored as per week, so 2 a day becomes 14; type
                    ' 2 asks for grams per week.
                    Select Case rs6(5).Value
                        Case 0
                            ' Each food's frequency radios share a group named by its row index,
                            ' so choices for different foods never clear each other.
                            an = an & "N:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' CHECKED ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=0'>|"
                            an = an & " M:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=0.25'>|"
                            an = an & " F:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=0.5'>|"
                            an = an & " 1:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=1'>|"
                            an = an & " 2:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=2'>|"
                            an = an & " 3:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=3'>|"
                            an = an & " 4:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=4'>|"
                            an = an & " 5:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=5'>|"
                            an = an & " 6:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=6'>|"
                            an = an & " 7:<INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=7'>|"

                        Case 1
                            an = an & "Per day: N <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' CHECKED ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=0'>|"
                            an = an & " 1 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=7'>|"
                            an = an & " 2 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=14'>|"
                            an = an & " 3 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=21'>|"
                            an = an & " 4 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=28'>|"
                            an = an & " 5 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=35'>|"
                            an = an & " 6 <INPUT TYPE=RADIO NAME='" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='fr[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=42'>|"
                        Case 2
                            ' The typed weekly grams become grams per day directly; output()
                            ' leaves this weight alone because the type is not below 2.
                            an = an & "Amount/week: <INPUT TYPE=TEXT ID=weight" & Mid(Str(n), 2, Len(Str(n)) - 1) & " ONKEYUP='wt[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=parseFloat(this.value)/7'> grams"
                    End Select

                    an = an & "</TD><TD STYLE='text-align:right'>"
                    ' Size choices only affect the calculated types; their group is prefixed with
                    ' S so it stays separate from the frequency group of the same row.
                    If rs6(5).Value <> 2 Then
                        an = an & "S <INPUT TYPE=RADIO NAME='S" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='siz[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=0.7'>"
                        an = an & " M <INPUT TYPE=RADIO NAME='S" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='siz[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=1' CHECKED>"
                        an = an & " L <INPUT TYPE=RADIO NAME='S" & Mid(Str(n), 2, Len(Str(n)) - 1) & "' ONCLICK='siz[" & Mid(Str(n), 2, Len(Str(n)) - 1) & "]=1.3'>"
                    End If
                    an = an & "</TD></TR>"
                    rs6.MoveNext()
                    n = n + 1
                End While
                an = an & "</TABLE><P ALIGN=CENTER><INPUT TYPE='BUTTON' VALUE='Output' ONCLICK='output()'></P>"
                an = an & "<span id='analysis'>Analysis will appear here</span>"
                ' n is emitted after all rows so output() loops over exactly the foods written.
                tt = tt + "n=" + CStr(n) + vbCrLf + "</SCRIPT>"

                ' File number 2 opened for output replaces any existing file at that path.
                FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write)
                Print(2, "<HTML><HEAD><TITLE>WinDiets Analysis</TITLE>" _
                    + tt + _
                       "</HEAD>" + _
                       "<BODY STYLE='font-size:14' onmousedown='if(event.button==2)" & _
                       "alert(""Right Mouse is Disabled"")'>" + _
                       an + _
                       "</BODY></HTML>")
                FileClose(2)
                dowhat = "webquest"

                ' The embedded browser loads the saved file, so what is shown is exactly what was
                ' written.
                WebBrowser2.Navigate(SaveFileDialog1.FileName)
            Catch ex As Exception
                ' Every failure in the export, from a missing connection or table to a file error,
                ' ends here with this single message.
                MsgBox("A database needs to be opened, a questionnaire designed and data entered first or there is a file problem.")
            End Try
        End If
    End Sub
End Class
