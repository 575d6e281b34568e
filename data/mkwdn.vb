' Writes windiets.wdn, the program's nutrient file, from the plain-text composition table.
'
' Usage: mono mkwdn.exe composition.txt windiets.wdn
'
' The program reads windiets.wdn as a random-access file of 5-byte records (the nuttype
' structure in frmMain.CombineAndMacronutrients.vb): warn, a 1-character fixed string
' (1 ANSI byte), then nutr, a Single (4 bytes, little-endian). Record (anum - 1) * 63 + nutrient holds nutrient 1 to 63 of
' food anum, and VB record numbers start at 1, so the record sits at byte ((anum - 1) * 63 +
' nutrient - 1) * 5. Every food number from 1 to 10942 (the UK and US foods, which Redefine
' nutrient reads all of), or up to the highest one in the table if that is more, gets its 63
' records; any record the table does not give is written as warn "N" (no data) with value 0.
'
' composition.txt holds one value a line: anum, nutrient number, value per 100 g and, optionally,
' the warn character (a line without one gets " ", an analysed value). "#" starts a comment.
' Built by data/data.targets with the VB compiler (runtime embedded) and run under Mono.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO

Module MakeWdn
    Const NutrientsPerFood As Integer = 63
    Const LastUsFood As Integer = 10942

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: mkwdn composition.txt windiets.wdn")
            Return 2
        End If
        Dim values As New Dictionary(Of Long, Single)
        Dim warns As New Dictionary(Of Long, Char)
        Dim lastFood As Integer = LastUsFood
        Dim lineNo As Integer = 0
        For Each rawLine As String In File.ReadAllLines(args(0))
            lineNo += 1
            Dim text As String = rawLine
            Dim hash As Integer = text.IndexOf("#"c)
            If hash >= 0 Then text = text.Substring(0, hash)
            Dim parts As String() = text.Split(New Char() {" "c, Convert.ToChar(9)}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Continue For
            Dim anum, nutrient As Integer
            Dim value As Single
            If parts.Length < 3 OrElse parts.Length > 4 _
               OrElse Not Integer.TryParse(parts(0), NumberStyles.None, CultureInfo.InvariantCulture, anum) _
               OrElse Not Integer.TryParse(parts(1), NumberStyles.None, CultureInfo.InvariantCulture, nutrient) _
               OrElse Not Single.TryParse(parts(2), NumberStyles.Float, CultureInfo.InvariantCulture, value) _
               OrElse anum < 1 OrElse nutrient < 1 OrElse nutrient > NutrientsPerFood _
               OrElse (parts.Length = 4 AndAlso (parts(3).Length <> 1 OrElse Convert.ToInt32(parts(3)(0)) > 126)) Then
                Console.Error.WriteLine(args(0) & "(" & lineNo & "): expected 'anum nutrient value [warn]', got '" & rawLine & "'")
                Return 1
            End If
            Dim record As Long = CLng(anum - 1) * NutrientsPerFood + nutrient
            If values.ContainsKey(record) Then
                Console.Error.WriteLine(args(0) & "(" & lineNo & "): food " & anum & " nutrient " & nutrient & " is given twice")
                Return 1
            End If
            values(record) = value
            warns(record) = If(parts.Length = 4, parts(3)(0), " "c)
            If anum > lastFood Then lastFood = anum
        Next
        Using output As New BinaryWriter(File.Create(args(1)))
            For record As Long = 1 To CLng(lastFood) * NutrientsPerFood
                If values.ContainsKey(record) Then
                    output.Write(CByte(Convert.ToInt32(warns(record))))
                    output.Write(values(record))
                Else
                    output.Write(CByte(Convert.ToInt32("N"c)))
                    output.Write(0.0F)
                End If
            Next
        End Using
        Console.WriteLine("mkwdn: wrote " & args(1) & ": " & lastFood & " foods, " & values.Count & " values")
        Return 0
    End Function
End Module
