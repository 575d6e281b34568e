Option Compare Text

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	
	Private Sub mnuSpday_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSpday.Click
		Dim dd As Integer
		Dim personname As String
		Dim d As nuttype
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		an = "<table>"
		an = an & "<TR><TD>diet</TD><TD>day</TD>"
        For b = 1 To numtab * 7
            an = an & "<TD>" & nn(nun(b)) & "</TD>"
        Next
		an = an & "</TR>"
		' n walks diet numbers from 1 upward; the Do loop has no exit test, so it ends only when a
		' statement inside throws, for example when reading name with no person row for n, and the
		' outer Catch swallows that.
		n = 1
        Try
            Do
                Try
                    ' rs2 may already be closed or never opened, so a failing Close is ignored
                    ' before reopening it.
                    rs2.Close()
                Catch ex As Exception

                End Try
			rs2.Open("select name from person where diet=" & n, cn2, adOpenDynamic, adLockOptimistic)
			
			personname = rs2.Fields("name").Value
			
			' Each person gets seven rows, one per day, and tot is cleared per day so each row
			' holds that day's sum only.
			For dd = 1 To 7
                For a = 1 To 63
                    tot(a) = 0
                Next a
				
                Try
                    rs2.Close()
                Catch ex As Exception

                End Try
                rs2.Open("select * from eaten where diet=" & n & " and day=" & dd, cn2, adOpenDynamic, adLockOptimistic)
				While Not rs2.EOF
                    For b = 1 To numtab * 7
                        d = nutan(rs2.Fields("anum").Value, nun(b))
                        ' The nutrient value is scaled by amt/100; an amt of 250 with a value of 4
                        ' adds 10 to the total.
                        d.nutr = d.nutr * (rs2.Fields("amt").Value / 100)
                        tot(nun(b)) = tot(nun(b)) + d.nutr
                    Next
					rs2.MoveNext()
				End While
				
				an = an & "<TR><TD>" & personname & "</TD><TD>" & dd & "</TD>"
                For b = 1 To numtab * 7
                    ' dec gives the decimal places per nutrient, so a nutrient with dec 1 and
                    ' total 12.345 shows 12.3.
                    an = an & "<TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
                Next
				an = an & "</TR>"
			Next dd
			n = n + 1
        Loop
        Catch ex As Exception
		
		End Try
		
		' n still being 1 means the first diet already failed, so no person row was written.
		If n = 1 Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			MsgBox("Either there is no worksheet or no data.")
		Else
			an = an & "</TABLE>"
			Try
                rs2.Close()
			Catch
			End Try
			' rs2 is left open on the whole eaten table once the report is done.
			rs2.Open("Select * From eaten", cn2, adOpenDynamic, adLockOptimistic)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			' dowhat records what kind of content an holds; both are set before the browser is
			' sent to blank.htm.
			dowhat = "analysis"
			WebBrowser2.Navigate(GetPath & "\blank.htm")
		End If
	End Sub
	
	
	Private Sub mnuSpdiet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSpdiet.Click
		Dim divider As Integer
		Dim d As nuttype
		Dim personname As String
		Dim dd As Integer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		an = "<table>"
		an = an & "<TR><TD>diet</TD>"
        For b = 1 To numtab * 7
            an = an & "<TD>" & nn(nun(b)) & "</TD>"
        Next
        an = an & "</TR>"
		n = 1
        Try
            Do
                ' divider counts only the days, out of 1 to 7, that have at least one eaten row,
                ' so the average is over recorded days: 300 units over 3 recorded days gives 100.
                divider = 0
                Try
                    rs2.Close()
                Catch ex As Exception

                End Try
                rs2.Open("select name from person where diet=" & n, cn2, adOpenDynamic, adLockOptimistic)
                personname = rs2.Fields("name").Value
                ' tot is cleared once per person, outside the day loop, so it collects the whole
                ' week before being divided.
                For a = 1 To 63
                    tot(a) = 0
                Next a
                For dd = 1 To 7
                    Try
                        rs2.Close()
                    Catch ex As Exception

                    End Try
                    rs2.Open("select * from eaten where diet=" & n & " and day=" & dd, cn2, adOpenDynamic, adLockOptimistic)
                    If Not rs2.EOF Then
                        divider = divider + 1
                    End If
                    While Not rs2.EOF
                        For b = 1 To numtab * 7
                            d = nutan(rs2.Fields("anum").Value, nun(b))
                            d.nutr = d.nutr * (rs2.Fields("amt").Value / 100)
                            tot(nun(b)) = tot(nun(b)) + d.nutr
                        Next b
                        rs2.MoveNext()
                    End While
                Next dd

                ' Only one row per person is written here, unlike the per-day report. A person
                ' with no eaten rows gets totals of 0.
                If divider = 0 Then divider = 1
                an = an & "<TR><TD>" & personname & "</TD>"
                For b = 1 To numtab * 7
                    an = an & "<TD>" & Math.Round((tot(nun(b)) / divider), dec(nun(b))) & "</TD>"
                Next b
                an = an & "</TR>"
                n = n + 1
            Loop
		Catch ex As Exception

		End Try
		
		If n = 1 Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			MsgBox("Either there is no worksheet or no data.")
		Else
			an = an & "</TABLE>"
			Try
                rs2.Close()
			Catch
			End Try
			rs2.Open("Select * From eaten", cn2, adOpenDynamic, adLockOptimistic)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			dowhat = "analysis"
			WebBrowser2.Navigate(GetPath & "\blank.htm")
		End If
	End Sub
	
	
	Private Sub TextBox4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox4.TextChanged
		' Checking happens only while custom is True, and a bad entry just shows a message; the
		' text stays in the box.
		If custom = True Then
			If IsNumeric(TextBox4.Text) = False Then
				MsgBox("Days must be numbers.")
				Return
			End If
		End If
	End Sub
	
	Private Sub TextBox5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox5.TextChanged
		If custom = True Then
			If IsNumeric(TextBox5.Text) = False Then
				MsgBox("Meals must be numbers; you can use 1215 to stand for 12:15 if you wish.")
				Return
			End If
		End If
	End Sub	
	
	Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
		' A non-numeric day leaves the previous day value in place.
		If IsNumeric(TextBox4.Text) Then
			day = Val(TextBox4.Text)
		End If
		' Entries shorter than four characters are rejected, so 915 is refused while 0915 gives
		' meal 915; doinfo still runs either way, using the old meal if it was rejected.
		If Len(TextBox5.Text) < 4 Then
			MsgBox("Meals must be in 24 hour format: e.g. 1240 with no punctuation.")
		Else
			If IsNumeric(TextBox5.Text) Then
				meal = Val(TextBox5.Text)
			End If
		End If
		doinfo()
	End Sub
	
	Private Sub mnuCusdays_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCusdays.Click
		' A diet of -1 marks recipe building, where per-person listings don't apply.
		If diet = -1 Then
			MsgBox("This is not available while constructing a recipe.")
			Return
		End If
		' Stopped until the list is loaded, so a tick can't read the page before it.
		Timer1.Enabled = False
		Try
			an = "<form name='f'><select name='foodch' size=30 style='height:470;width:100;font-size:16;background-color:CornSilk'>"
			
			cmd3.CommandText = "select distinct day from eaten where diet=" & diet & " order by day"
            Try
                rs3.Close()
            Catch ex As Exception

            End Try
			
			rs3 = cmd3.Execute
			n = 0
			Do Until rs3.EOF
				an = an & "<option>" & rs3.Fields("day").Value & "</option>"
                ' findcode is filled from index 0 in the same order as the options, so an option's
                ' position maps to its day number.
                findcode(n) = rs3.Fields("day").Value
				n = n + 1
				rs3.MoveNext()
			Loop 
			an = an & "</select>"
			' chosenfood of -1 means nothing is picked from the new list yet.
			chosenfood = -1
			dowhat = "customday"
			WebBrowser2.Navigate(GetPath & "\blank.htm")
		Catch
			MsgBox("You must have a worksheet open containing data for this person.")
		End Try
		
	End Sub
	
	Private Sub mnuCusmeals_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCusmeals.Click
		Dim hh As String
        If diet = -1 Then
            MsgBox("This is not available while constructing a recipe.")
            Return
        End If
		' Stopped until the list is loaded, so a tick can't read the page before it.
		Timer1.Enabled = False
		Try
			an = "<form name='f'><select name='foodch' size=30 style='height:470;width:100;font-size:16;background-color:CornSilk'>"
			
            ' Meals are listed only for the current day, e.g. the one last set by Button1 or
            ' picked on the List days page.
            cmd3.CommandText = "select distinct meal from eaten where diet=" & diet & " and day=" & day & " order by meal"
            Try
                rs3.Close()
            Catch ex As Exception

            End Try
			
			rs3 = cmd3.Execute
			n = 0
			
			Do Until rs3.EOF
				' Str puts a leading space before non-negative numbers, which Mid from position 2
				' strips; 915 becomes " 915" and then "915".
				hh = Mid(Str(rs3.Fields("meal").Value), 2, Len(Str(rs3.Fields("meal").Value)) - 1)
				' Left-padding with zeros to four characters makes 915 display as 0915.
				Do Until Len(hh) >= 4
					hh = "0" & hh
				Loop 
				an = an & "<option>" & hh & "</option>"
                ' findcode keeps the raw meal number, not the padded text shown in the list.
                findcode(n) = rs3.Fields("meal").Value
				n = n + 1
				rs3.MoveNext()
			Loop 
			an = an & "</select>"
			chosenfood = -1
			dowhat = "custommeal"
			WebBrowser2.Navigate(GetPath & "\blank.htm")
		Catch
			MsgBox("You must have a worksheet open containing data for this person.")
		End Try
	End Sub
	
End Class
