Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Exports the rows of rs2 (the eaten table on cn2) into a new Jet .mdb file chosen by the
	''' user. It first collects the distinct food codes into q, and each code's index in q becomes
	''' that food's numb in the export. It then builds the diets, foods, warn, person, quests and
	''' people tables over cn6 and copies person rows through cmd3. Next it writes one foods row and
	''' one warn row per distinct code from nutan, writes the diet entries mapped to numb, and adds
	''' a column for each nutrient selected in the foodch list. At the end rs2 is reopened on the
	''' whole eaten table, and doinfo runs after success or after a name clash.
	''' </summary>
	Private Sub createdb()
        Dim catdb As ADOX.Catalog
		Dim temp2 As String
		Dim temp1 As String
        Dim q() As Long, pe As Integer
		Dim codenum As Long
		
		
		' Counting the rows gives the size of q, and any failure here, such as rs2 not being open,
		' is treated as no worksheet.
		Try 
			n = 0
			rs2.MoveFirst()
			Do While Not rs2.EOF
				n = n + 1
				rs2.MoveNext()
			Loop 
		Catch
			MsgBox("You must have a worksheet open.")
			Exit Sub
		End Try
		
		' q gets one slot per row, which is enough even if every code differs; each code is
		' checked against q(0..n), including the still-empty slot at n, so a code of 0 always
		' matches and is never added.
		ReDim q(n)
		rs2.MoveFirst()
		n = 0
		Do While Not rs2.EOF
			b = 0
			For a = 0 To n
				If rs2.Fields("code").Value = q(a) Then
					b = 1
				End If
			Next a
			
			If b = 0 Then
				q(n) = rs2.Fields("code").Value
				n = n + 1
			End If
			
			rs2.MoveNext()
		Loop 
		' After the loop n holds the count of distinct codes, and decrementing makes it the last
		' index, e.g. codes 5,7,5 give q = {5,7} and n = 1.
		n = n - 1
		
		catdb = New ADOX.Catalog
		SaveFileDialog1.FileName = ""
		SaveFileDialog1.Filter = "Access database files (*.mdb)|*.mdb"
		SaveFileDialog1.Title = "New Database"
		temp2 = ""
		temp1 = ""
		If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			
			' A last dot that lies before the last backslash (or slash) belongs to a folder name, so the name
			' counts as having no extension and .mdb is appended, e.g. C:\a.b\diet becomes
			' C:\a.b\diet.mdb; otherwise the extension is replaced.
			pe = InStrRev(SaveFileDialog1.FileName, ".", , CompareMethod.Text)
			If pe < Math.Max(InStrRev(SaveFileDialog1.FileName, "\"), InStrRev(SaveFileDialog1.FileName, "/")) Then
				pe = 0
			End If
			
			If pe = 0 Then
				SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".mdb"
			Else
				SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, pe - 1) & ".mdb"
			End If
			
			
			
			' temp2 and temp1 are the bare file names of the form caption and the chosen file,
			' with the last four characters dropped; Option Compare Text makes the match
			' case-insensitive.
			For a = Len(Text) To 1 Step -1
				If Mid(Text, a, 1) = "\" Or Mid(Text, a, 1) = "/" Then
					temp2 = Mid(Text, a + 1, Len(Text) - a - 4)
					Exit For
				End If
			Next a
			
			
			For a = Len(SaveFileDialog1.FileName) To 1 Step -1
				If Mid(SaveFileDialog1.FileName, a, 1) = "\" Or Mid(SaveFileDialog1.FileName, a, 1) = "/" Then
					temp1 = Mid(SaveFileDialog1.FileName, a + 1, Len(SaveFileDialog1.FileName) - a - 4)
					Exit For
				End If
			Next a
			
			
			If temp2 = temp1 Then
				MsgBox("You can not use the same name as the workspace.")
				doinfo()
				Exit Sub
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			
			' cn6 may still be open from an earlier export, and errors are ignored because it may
			' already be closed; Kill removes any existing file so Catalog.Create can make a new
			' one.
			Try 
				cn6.Close()
			Catch 
			End Try
			
			Try 
				Kill(SaveFileDialog1.FileName)
			Catch 
			End Try
			
			
			catdb.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SaveFileDialog1.FileName)
			
			
			' Open database
			cn6.Provider = "Microsoft.Jet.OLEDB.4.0"
			cn6.Open("Data Source=" & SaveFileDialog1.FileName)
			' Each table is created empty, then widened one column at a time.
			cn6.Execute("CREATE TABLE diets")
			cn6.Execute("ALTER TABLE diets ADD COLUMN diets INTEGER")
			cn6.Execute("ALTER TABLE diets ADD COLUMN days INTEGER")
			cn6.Execute("ALTER TABLE diets ADD COLUMN meals INTEGER")
			cn6.Execute("ALTER TABLE diets ADD COLUMN numb INTEGER")
			cn6.Execute("ALTER TABLE diets ADD COLUMN weight NUMBER")
			cn6.Execute("CREATE TABLE foods")
			
			cn6.Execute("ALTER TABLE foods ADD COLUMN numb INTEGER")
            cn6.Execute("ALTER TABLE foods ADD COLUMN food TEXT(255)") ' need this for long names
			cn6.Execute("ALTER TABLE foods ADD COLUMN code INTEGER")
			cn6.Execute("ALTER TABLE foods ADD COLUMN q INTEGER")
			cn6.Execute("ALTER TABLE foods ADD COLUMN groups TEXT(3)")
			' foods, warn and quests each get numtab*7 nutrient columns named by nn(nun(a)), in
			' the same order, because later code writes these columns by position.
			For a = 1 To numtab * 7
				cn6.Execute("ALTER TABLE foods ADD COLUMN " & RTrim(nn(nun(a))) & " NUMBER")
			Next 
			
			cn6.Execute("CREATE TABLE warn")
			
			cn6.Execute("ALTER TABLE warn ADD COLUMN numb INTEGER")
			For a = 1 To numtab * 7
				cn6.Execute("ALTER TABLE warn ADD COLUMN " & RTrim(nn(nun(a))) & " TEXT(1)")
			Next 
			cn6.Execute("CREATE TABLE person")
			cn6.Execute("ALTER TABLE person ADD COLUMN diets INTEGER")
			cn6.Execute("ALTER TABLE person ADD COLUMN agesex INTEGER")
			cn6.Execute("ALTER TABLE person ADD COLUMN age INTEGER")
			cn6.Execute("ALTER TABLE person ADD COLUMN sex TEXT(1)")
			cn6.Execute("ALTER TABLE person ADD COLUMN weight NUMBER")
			cn6.Execute("ALTER TABLE person ADD COLUMN height NUMBER")
			
			cn6.Execute("ALTER TABLE person ADD COLUMN name MEMO")
			cn6.Execute("ALTER TABLE person ADD COLUMN address MEMO")
			cn6.Execute("ALTER TABLE person ADD COLUMN comment MEMO")
			cn6.Execute("CREATE TABLE quests")
			
			cn6.Execute("ALTER TABLE quests ADD COLUMN numbq INTEGER")
			cn6.Execute("ALTER TABLE quests ADD COLUMN quest TEXT(54)")
			cn6.Execute("ALTER TABLE quests ADD COLUMN totwt NUMBER")
			cn6.Execute("ALTER TABLE quests ADD COLUMN porwt NUMBER")
			cn6.Execute("ALTER TABLE quests ADD COLUMN fact NUMBER")
			cn6.Execute("ALTER TABLE quests ADD COLUMN calc INTEGER")
			
			For a = 1 To numtab * 7
				cn6.Execute("ALTER TABLE quests ADD COLUMN " & RTrim(nn(nun(a))) & " NUMBER")
			Next 
			' Seeds quests with 100 blank questions numbered 1 to 100.
			rs6.Open("Select * From quests", cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			For a = 1 To 100
				rs6.AddNew()
				rs6.Fields("numbq").Value = a
				rs6.Fields("quest").Value = ""
				rs6.Fields("calc").Value = 0
				rs6.Update()
			Next 
			
			cn6.Execute("CREATE TABLE people")
			cn6.Execute("ALTER TABLE people ADD COLUMN person INTEGER")
			cn6.Execute("ALTER TABLE people ADD COLUMN qn INTEGER")
			cn6.Execute("ALTER TABLE people ADD COLUMN freq TEXT(4)")
			cn6.Execute("ALTER TABLE people ADD COLUMN bors INTEGER")
			
			rs6.Close()
			rs6.Open("Select * From person", cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			cmd3.CommandText = "select * from person"
			
			Try 
				rs3.Close()
			Catch 
			End Try
			' The first nine fields of each source person row are copied by position into the nine
			' person columns; a field that fails is reported and skipped, but the row is still
			' saved.
			rs3 = cmd3.Execute
			
			Do While rs3.EOF = False
				rs6.AddNew()
				For a = 0 To 8
					Try 
						rs6.Fields(a).Value = rs3.Fields(a).Value
					Catch ax As Exception
						MsgBox(ax.Message)
					End Try
				Next 
				rs6.Update()
				rs3.MoveNext()
			Loop 
			
			rs6.Close()
			rs6.Open("Select * From foods", cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			
			' Writes one foods row per distinct code, with numb as the index into q; rs2 is
			' reopened filtered to that code, and its first row supplies the name and anum.
			For a = 0 To n
				rs2.Close()
                rs2.Open("Select * From eaten where code=" & q(a), cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				
				rs6.AddNew()
				rs6.Fields("numb").Value = a
				rs6.Fields("food").Value = rs2.Fields("fname").Value
				rs6.Fields("code").Value = rs2.Fields("code").Value
				rs6.Fields("q").Value = 0
				' Positive codes take their group from foods and all others from usa; with no
				' match the group is OTH.
				If rs2.Fields("code").Value > 0 Then
					cmd.CommandText = "select [group] from foods where code=" & rs2.Fields("code").Value
					rs = cmd.Execute
					If rs.EOF = False Then
						rs6.Fields("groups").Value = rs.Fields("group").Value
					Else
						rs6.Fields("groups").Value = "OTH"
					End If
				Else
					cmd.CommandText = "select [group] from usa where code=" & rs2.Fields("code").Value
					rs = cmd.Execute
					If rs.EOF = False Then
						rs6.Fields("groups").Value = rs.Fields("group").Value
					Else
						rs6.Fields("groups").Value = "OTH"
					End If
				End If
				
				' Offset 4 skips the fixed columns numb, food, code, q and groups (fields 0 to 4),
				' so c = 1 writes field 5, the first nutrient column.
				For c = 1 To numtab * 7
                    rs6.Fields(c + 4).Value = nutan(rs2.Fields("anum").Value, nun(c)).nutr
				Next 
				rs6.Update()
			Next 
			
			rs6.Close()
			rs6.Open("Select * From warn", cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			For a = 0 To n
				rs2.Close()
                rs2.Open("Select * From eaten where code=" & q(a), cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				
				rs6.AddNew()
				rs6.Fields("numb").Value = a
				For c = 1 To numtab * 7
					' warn has only numb before its nutrient columns, so field c is the c-th
					' nutrient.
					rs6.Fields(c).Value = nutan(rs2.Fields("anum").Value, nun(c)).warn
				Next 
				rs6.Update()
			Next 
			rs6.Close()
			rs6.Open("Select * From diets", cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			
			rs2.Close()
			' Only entries with diet > 0 are exported, ordered by diet, day and meal.
			rs2.Open("Select * From eaten where diet>0 order by diet,day,meal", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			Do While rs2.EOF = False
				rs6.AddNew()
				rs6.Fields("diets").Value = rs2.Fields("diet").Value
				rs6.Fields("days").Value = rs2.Fields("day").Value
				rs6.Fields("meals").Value = rs2.Fields("meal").Value
				codenum = rs2.Fields("code").Value
				
				' Finds codenum's index in q; setting a = n ends the loop after this pass, and a
				' code missing from q, such as 0, leaves numb unset.
				For a = 0 To n
					If q(a) = codenum Then
						rs6.Fields("numb").Value = a
						a = n
					End If
				Next 
				rs6.Fields("weight").Value = rs2.Fields("amt").Value
				rs6.Update()
				rs2.MoveNext()
			Loop 
			
			' Each item selected in foodch becomes a bracketed column in foods, warn and quests;
			' only foods and warn receive values.
			For a = 0 To WebBrowser2.Document.DomDocument.getElementById("foodch").length - 1
				If WebBrowser2.Document.DomDocument.getElementById("foodch").options(a).selected = True Then
					
					Try 
						rs6.Close()
					Catch 
					End Try
					temp2 = RTrim(WebBrowser2.Document.DomDocument.getElementById("foodch").options(a).text)
					
					cn6.Execute("ALTER TABLE foods ADD COLUMN [" & temp2 & "] NUMBER")
					cn6.Execute("ALTER TABLE warn ADD COLUMN [" & temp2 & "] TEXT(1)")
					cn6.Execute("ALTER TABLE quests ADD COLUMN [" & temp2 & "] NUMBER")
					
					For b = 0 To n
						
						Try 
							rs2.Close()
						Catch 
						End Try
						rs2.Open("Select * From eaten where code=" & q(b), cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
						
						' Records with anum below 3424 join the extra table through foods and all
						' others through usa; doubling the apostrophes keeps the nutrient name
						' valid inside the quoted SQL string.
						If rs2.Fields("anum").Value < 3424 Then
							cmd.CommandText = ("select amt,warn from nutsextra,extra,foods where nn='" & Replace(temp2, "'", "''") & "' and extra.n=nutsextra.n and foods.code=extra.code and anum=") & rs2.Fields("anum").Value
						Else
							cmd.CommandText = ("select amt,warn from nutsextra,extra,usa where nn='" & Replace(temp2, "'", "''") & "' and extra.n=nutsextra.n and usa.code=extra.code and anum=") & rs2.Fields("anum").Value
						End If
						
						rs.Close()
						rs = cmd.Execute
						
						
						Try 
							rs6.Close()
						Catch 
						End Try
						' The foods row for index b is reopened by numb so that only that one row
						' is updated.
						rs6.Open("Select * From foods where numb=" & b, cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
						
						' With no matching extra row, the amount is set to 0 and the warning to N.
						If rs.EOF = False Then
							rs6.Fields(temp2).Value = rs.Fields("amt").Value
						Else
							rs6.Fields(temp2).Value = 0
						End If
						rs6.Update()
						
						rs6.Close()
						rs6.Open("Select * From warn where numb=" & b, cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
						If rs.EOF = False Then
							rs6.Fields(temp2).Value = rs.Fields("warn").Value
						Else
							rs6.Fields(temp2).Value = "N"
						End If
						rs6.Update()
					Next 
				End If
			Next a
			
			rs2.Close()
			
			
			' Closing cn6 releases the new file, and rs2 is reopened on all of eaten because the
			' loops above left it on a filtered query.
			cn6.Close()
			rs2.Open("Select * From eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			Me.Cursor = System.Windows.Forms.Cursors.Default
            doinfo()
        End If
		
	End Sub
End Class
