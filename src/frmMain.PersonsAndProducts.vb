' Each handler here builds one screen's HTML markup in the shared string an and sets dowhat to
' name that screen. It then points WebBrowser2 at blank.htm in the program folder, so the markup
' travels through shared fields and not through the call. The person handler adds a row to the
' person table and resets the day and meal view. Typing in TextBox3 can unlock the administrative
' menus. The update handler swaps dietprod.mdb for a downloaded copy, keeping a backup so the old
' file can be put back.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Friend Class frmMain

	Inherits System.Windows.Forms.Form

	Private Sub mnuSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSetup.Click
		Try
			Dim f As Boolean
			' Reading EOF raises an error when rs2 is not open, which sends control to the Catch
			' and its worksheet message.
			f = rs2.EOF
			an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=9>Setup Analysis Table</TD></TR>"
			' Nine rows of seven dropdowns give select ids from 1 to 63, computed as (a - 1) * 7 +
			' b; for example a = 2, b = 3 gives id 10. Every dropdown lists nn(1) through nn(63).
			For a = 1 To 9
				an = an & "<TR><td><input name='r' type=radio></td>"
				For b = 1 To 7
					an = an & "<td><select id='" & (a - 1) * 7 + b & "'>"
					For c = 1 To 63
						an = an & "<option>" & nn(c) & "</option>"
					Next c
					an = an & "</select>"
				Next b
				an = an & "</tr>"
			Next a
			an = an & "</table><p align=center><input type=button value='Default type 1' onclick='df1()'><input type=button value='Default type 2' onclick='df2()'>"
			an = an & "<br>Please note that changes made to the layout of tables do not take effect until you click the 'Confirm' button. Use the Help Nutrients and Abbreviations menu to find out more about the nutrients."
			an = an & " In particular, note there are two methods of calculating non-milk extrinsic sugars (NMES) in the program.</p>"
			dowhat = "setup"
			WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
		Catch
			MsgBox("You must have a worksheet open.")
		End Try
	End Sub
	Private Sub mnuAddpers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAddpers.Click
		' A diet value of -1 marks recipe construction, so no person is added then.
		If diet = -1 Then
			MsgBox("You can not add a person when constructing a recipe.")
			Exit Sub
		End If
		Try
			cmd3.CommandText = "Select max(diet) from person"
			Try
				rs3.Close()
			Catch
			End Try
			rs3 = cmd3.Execute()
			' The new person's key is one more than the current maximum; for example, a maximum of
			' 4 gives diet 5.
			diet = rs3.Fields(0).Value + 1
			rs2.Close()
			rs2.Open("Select * From person", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			' Only the diet column is written, so every other column of the new row keeps the
			' table's default values.
			rs2.AddNew()
			rs2.Fields("diet").Value = diet
			rs2.Update()
			rs2.Close()
			' rs2 is left open on the eaten table, and the view is reset to day 1, meal 1 before
			' doinfo runs.
			rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			MsgBox("Now you have another person added, you may wish to edit the person data since by default a 30-year-old man is added.")
			day = 1
			meal = 1
			ComboBox3.SelectedIndex = 0
			ComboBox4.SelectedIndex = 0
			doinfo()
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub
	Private Sub mnuFindpers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFindpers.Click
		If diet = -1 Then
			MsgBox("You can not find a person when constructing a recipe.")
			Exit Sub
		End If
		' Stopped until the list is loaded, so a tick can't read the page before it.
		Timer1.Enabled = False
		cmd3.CommandText = "select * from person order by diet"
		Try
			rs3.Close()
		Catch
		End Try
		rs3 = cmd3.Execute()
		an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:12;background-color:CornSilk'>"
		' People are listed in diet order, one option per row, and chosenfood is reset to -1 so no
		' earlier choice carries over.
		Do While Not rs3.EOF
			an = an & "<option>" & rs3.Fields("name").Value & "</option>"
			rs3.MoveNext()
		Loop 
		an = an & "</select></form>"
		chosenfood = -1
		dowhat = "findperson"
		WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
	End Sub
	Private Sub mnuFried_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFried.Click
		Try
			Dim f As Boolean
			' This EOF read works as the same open-worksheet guard used in the setup handler.
			f = rs2.EOF
			an = "<select id='fried' style='position:absolute;top:10;left:10;width:280;font-size:12;background-color:CornSilk'>"
			cmd.CommandText = "select fname from fried,foods where foods.code=fried.code0"
			' rs must already be open; if it is not, Close raises and the Catch shows the
			' worksheet message.
			rs.Close()
			rs = cmd.Execute()
			Do While Not rs.EOF
				an = an & "<option>" & rs.Fields("fname").Value & "</option>"
				rs.MoveNext()
			Loop 
			an = an & "</select>"
			an = an & "<select id='oil' size=23 style='position:absolute;top:50;left:10;height:320;width:280;font-size:12;background-color:CornSilk'>"
			cmd.CommandText = "select fname from oils,foods where foods.code=oils.code"
			rs.Close()
			rs = cmd.Execute()
			Do While Not rs.EOF
				an = an & "<option>" & rs.Fields("fname").Value & "</option>"
				rs.MoveNext()
			Loop 
			an = an & "</select><span id='tab' style='position:absolute;left:300;top:50'></span>"
			chosenfood = -1
			chosenfood2 = -1
			dowhat = "fried"
			WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
		Catch
			MsgBox("You must have a worksheet open.")
		End Try
	End Sub
	Private Sub mnuKind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuKind.Click
		Timer1.Enabled = False
		Try
			Dim f As Boolean
			f = rs2.EOF
			an = "<span style='position:absolute;left:10;top:10'>Name:</span><input type=text id='word' style='position:absolute;top:10;left:60;width:230;font-size:12;background-color:CornSilk'>"
			an = an & "<select id='kind1' style='position:absolute;top:50;left:10;width:280;font-size:12;background-color:CornSilk'>"
			' The distinct kinds are read once and then listed twice. MoveFirst rewinds the
			' recordset so both dropdowns show the same kinds in the same order.
			cmd5.CommandText = "select distinct kind from kinds order by kind"
			Try
				rs5.Close()
			Catch
			End Try
			rs5 = cmd5.Execute()
			Do While Not rs5.EOF
				an = an & "<option>" & rs5.Fields("kind").Value & "</option>"
				rs5.MoveNext()
			Loop 
			an = an & "</select>"
			an = an & "<select id='kind2' style='position:absolute;top:70;left:10;width:280;font-size:12;background-color:CornSilk'>"
			rs5.MoveFirst()
			Do While Not rs5.EOF
				an = an & "<option>" & rs5.Fields("kind").Value & "</option>"
				rs5.MoveNext()
			Loop 
			an = an & "</select>"
			' The button does not submit anything. It writes findbykinds into the value of the
			' hidden hid element.
			an = an & "<input type=button value='Search by type' style='position:absolute;top:100;left:10;font-size:12' onclick='document.getElementById(""hid"").value=""findbykinds""'>"
			an = an & "<span id='sp' style='position:absolute;top:130;left:10;height:360;width:280;font-size:12;background-color:CornSilk'>"
			an = an & "</span><span id='tab' style='position:absolute;left:300;top:10'>This data are not guaranteed. Use the upper textbox to enter part of the name of a product, or use the two select inputs below the textbox. "
			an = an & "You must specify using two classifications; if you ignore either, nothing will be found (P- stands for prescribable in UK). "
			an = an & "Products should be selected by clicking and information will appear on the right of the screen. If no product appears then assume nothing matches the two classifications requested.</span><span id='url' style='visibility:hidden'></span><input type=button id='hid' style='visibility:hidden'>"
			' partword and both chosen indexes are cleared each time this screen is rebuilt.
			partword = ""
			chosenfood = -1
			chosenfood2 = -1
			dowhat = "kinds"
			WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
		Catch
			MsgBox("There is an error so this screen can not be used.")
		End Try
	End Sub
	Private Sub TextBox3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox3.TextChanged
		' The check runs only while mnuChpass is still disabled. Each character code is multiplied
		' by its position plus one and summed; for example "AB" gives 65*2 + 66*3 = 328. That sum
		' is compared with the pass field of the first pwd row.
		If mnuChpass.Enabled = False Then
			n = 0
			For a = 1 To Len(TextBox3.Text)
				n = n + Asc(Mid(TextBox3.Text, a, 1)) * (a + 1)
			Next a
			cmd.CommandText = "select * from pwd"
			rs.Close()
			rs = cmd.Execute()
			If rs.Fields("pass").Value = n Then
				mnuChpass.Enabled = True
				mnuUpdiet.Enabled = True
				mnuEdprods.Enabled = True
				mnuRefine.Enabled = True
				mnuLocglob.Enabled = True
				' mnuDown stays disabled when its Tag is 3.
				If mnuDown.Tag <> 3 Then mnuDown.Enabled = True
				mnufdtables.Enabled = True
			End If
		End If
	End Sub
	Private Sub mnuUpdiet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpdiet.Click
		If MsgBox("Are you sure you want to replace the Dietetic Product Database with the latest version on the Internet?", MsgBoxStyle.YesNo, "Update") = MsgBoxResult.Yes Then
			Dim url As String
			url = "http://" & InputBox("Update from:", , "www2.downloads.example/windiets/dietprod.mdb")
			Try
				' The database connection is closed before its file is overwritten. A copy named
				' dietprodt.mdb is kept so the Catch can restore it.
				cn5.Close()
				FileCopy(datafolder & "\dietprod.mdb", datafolder & "\dietprodt.mdb")
				Me.WebClient1.DownloadFile(url, datafolder & "\dietprod.mdb")
				cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\dietprod.mdb;Persist Security Info=False"
				cn5.Open()
				cmd5.ActiveConnection = cn5
				MsgBox("You now have the latest version of the file downloaded but remember that the data are not guaranteed.")
				' The backup is deleted only after the new file has opened successfully.
				Kill(datafolder & "\dietprodt.mdb")
			Catch ex As Exception
				' On any failure the backup is copied back over dietprod.mdb, and the connection
				' is reopened on it before the error is shown.
				FileCopy(datafolder & "\dietprodt.mdb", datafolder & "\dietprod.mdb")
				Kill(datafolder & "\dietprodt.mdb")
				cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\dietprod.mdb;Persist Security Info=False"
				cn5.Open()
				cmd5.ActiveConnection = cn5
				MsgBox(ex.Message)
			End Try
		End If
	End Sub
End Class
