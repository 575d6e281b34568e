Option Compare Text
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	Private Sub mnuCalib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCalib.Click
		' Arrays are indexed 1 to 100 by question number; slot 0 is never used.
		Dim x(100), y(100), m(100) As Single
		Dim z(100) As Integer
		Dim c, mult As Single
		Dim p, i, np As Integer
		Try
			Try
				' Closing an rs6 that is not open throws, so the error is swallowed and the next
				' Open can start clean.
				rs6.Close()
			Catch
			End Try
			' p counts distinct diet and day pairs, which the factor formula uses as the number of
			' recorded diet-days.
			rs6.Open("select distinct diets,days from diets", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			p = 0
			While Not rs6.EOF
				p = p + 1
				rs6.MoveNext()
			End While
			rs6.Close()
			rs6.Open("select distinct diets from diets", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			i = 0
			While Not rs6.EOF
				i = i + 1
				rs6.MoveNext()
			End While
			rs6.Close()
			rs6.Open("select distinct person from people", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			np = 0
			Do While Not rs6.EOF
				np = np + 1
				rs6.MoveNext()
			Loop
			' i counts distinct diets and np counts distinct respondents; a mismatch only warns,
			' and Cancel exits with rs6 still open.
			If i <> np Then
				If MsgBox("The idea of calibration is to administer the questionnaire to the same people who completed the weighed intakes but the numbers of people are not the same. Select yes to continue despite this warning.", MsgBoxStyle.OkCancel, "Warning") = MsgBoxResult.Cancel Then Exit Sub
			End If
			rs6.Close()
			rs6.Open("select totwt,porwt,calc from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			' Exactly 100 rows are read in table order; with fewer, reading past EOF throws into
			' the outer Catch.
			a = 1
			Do
				x(a) = rs6.Fields("totwt").Value
				y(a) = rs6.Fields("porwt").Value
				z(a) = rs6.Fields("calc").Value
				rs6.MoveNext()
				a = a + 1
			Loop Until a = 101
			a = 1
			Do
				rs6.Close()
				rs6.Open("select freq,bors from people where qn=" & a, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
				' calc chooses how freq is read: type 0 takes the codes M, F and N or a number,
				' type 1 takes a number times 7, and type 2 takes a plain sum with no bors
				' scaling.
				Select Case z(a)
					Case 0
						c = 0
						Do While Not rs6.EOF
							' bors 0, 1 and 2 (small, medium, large) scale by 0.7, 1 and 1.3, as the
							' web questionnaire does; any other value keeps whatever mult held before.
							Select Case rs6.Fields(1).Value
								Case 0
									mult = 0.7
								Case 1
									mult = 1
								Case 2
									mult = 1.3
							End Select
							Select Case rs6.Fields(0).Value
								Case "M"
									c = c + 0.25 * mult
								Case "F"
									c = c + 0.5 * mult
								Case "N"
								Case Else
									c = c + Val(rs6.Fields(0).Value) * mult
							End Select
							rs6.MoveNext()
						Loop
						If c > 0 Then
							' The factor is the weighed total times np times 7, divided by the
							' summed frequency times p times the portion weight; for example,
							' x=1400, np=10, p=20, c=5 and y=100 give 98000/10000 = 9.8.
							m(a) = x(a) * np * 7 / (c * p * y(a))
						Else
							' With no positive answers, the factor defaults to 1.
							m(a) = 1
						End If
					Case 1
						c = 0
						Do While Not rs6.EOF
							Select Case rs6.Fields(1).Value
								Case 0
									mult = 0.7
								Case 1
									mult = 1
								Case 2
									mult = 1.3
							End Select
							c = c + Val(rs6.Fields(0).Value) * mult * 7
							rs6.MoveNext()
						Loop
						If c > 0 Then
							m(a) = x(a) * np * 7 / (c * p * y(a))
						Else
							m(a) = 1
						End If
					Case 2
						c = 0
						Do While Not rs6.EOF
							c = c + Val(rs6.Fields(0).Value)
							rs6.MoveNext()
						Loop
						If c > 0 Then
							' Type 2 leaves porwt out of the divisor.
							m(a) = x(a) * np * 7 / (c * p)
						Else
							m(a) = 1
						End If
				End Select
				a = a + 1
			Loop Until a = 101
			rs6.Close()
			' Factors are written back by row position, so this query must return quests rows in
			' the same order as the earlier totwt read.
			rs6.Open("select fact from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
			a = 1
			Do
				rs6.Fields("fact").Value = m(a)
				rs6.Update()
				rs6.MoveNext()
				a = a + 1
			Loop Until a = 101
			MsgBox("Calibration complete.")
		Catch
			MsgBox("A database needs to be opened, a questionnaire designed and data entered first.")
		End Try
	End Sub


    Private Sub mnuAnalquest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAnalquest.Click
        Dim x(), w As Single
        Dim mult As Single
        Dim c As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            Try
                rs6.Close()
            Catch
            End Try
            ' The columns are freq (0), bors (1), then every quests column; index 5 is read as a
            ' weight, index 7 as the calc type, and index 8 onward as the columns to total.
            ' Ordering by person then qn keeps each person's answers together.
            rs6.Open("select freq,bors,quests.* from quests,people where people.qn=quests.numbq order by person,qn", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            c = rs6.Fields.Count - 1
            ReDim x(c)
            an = "<table><tr>"
            For b = 8 To c
                an = an & "<td>" & rs6.Fields(b).Name & "</td>"
            Next b
            an = an & "</tr>"
            n = 1
            ' Each pass takes exactly 100 joined rows as one person; running out of rows partway
            ' through a person throws into the Catch.
            Do While Not rs6.EOF
                For b = 8 To c
                    x(b) = 0
                Next b
                an = an & "<tr>"
                a = 1
                Do
                    w = 0
                    Select Case rs6.Fields(7).Value
                        Case 0
                            Select Case rs6.Fields(1).Value
                                Case 0
                                    mult = 0.7
                                Case 1
                                    mult = 1
                                Case 2
                                    mult = 1.3
                            End Select
                            Select Case rs6.Fields(0).Value
                                Case "M"
                                    w = 0.25 * mult
                                Case "F"
                                    w = 0.5 * mult
                                Case "N"
                                Case Else
                                    w = Val(rs6.Fields(0).Value) * mult
                            End Select
                            ' Field 5 scales the frequency for types 0 and 1 only.
                            w = w * rs6.Fields(5).Value
                        Case 1
                            Select Case rs6.Fields(1).Value
                                Case 0
                                    mult = 0.7
                                Case 1
                                    mult = 1
                                Case 2
                                    mult = 1.3
                            End Select
                            w = Val(rs6.Fields(0).Value) * mult * 7
                            w = w * rs6.Fields(5).Value
                        Case 2
                            w = Val(rs6.Fields(0).Value)
                    End Select
                    For b = 8 To c
                        ' For example, freq F, bors 1 and field 5 = 100 give w = 50, so a column
                        ' value of 200 adds 50*200/700 ≈ 14.29.
                        x(b) = x(b) + w * rs6.Fields(b).Value / 700
                    Next b
                    rs6.MoveNext()
                    a = a + 1
                Loop Until a = 101
                For b = 8 To c
                    an = an & "<td>" & Math.Round(x(b), 2) & "</td>"
                Next b
                an = an & "</tr>"
            Loop
            an = an & "</table>"
            Me.Cursor = Cursors.Default
            dowhat = "analysis"
            ' Only blank.htm from the application folder is loaded here; the table stays in an,
            ' with dowhat set to analysis.
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
        Catch
            Me.Cursor = Cursors.Default
            MsgBox("A database needs to be opened, a questionnaire designed and data entered first.")
        End Try
    End Sub
End Class
