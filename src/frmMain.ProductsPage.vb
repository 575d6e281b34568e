Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
    Private Sub doedprods()
        Try
            cmd.CommandText = "Select * from nutorder"
            ' rs must already be open here; if it is not, Close raises and the outer Catch shows
            ' the error message instead of the page.
            rs.Close()
            rs = cmd.Execute()
            ' Counting starts at 1, so the first nutorder row lands in nun(1) and nun(0) is left
            ' untouched.
            n = 1
            Do While rs.EOF = False
                nun(n) = rs.Fields("field1").Value
                rs.MoveNext()
                n = n + 1
            Loop
            ' rs5 may not be open yet, so a failure to close it is ignored.
            Try
                rs5.Close()
            Catch

            End Try
            an = "<html><head><script>" & vbCrLf
            an = an & "product=new Array();co1=new Array();co2=new Array();address=new Array();datup=new Array();" & vbCrLf
            cmd5.CommandText = "select * from prods"
            rs5 = cmd5.Execute()
            n = 0
            Do While rs5.EOF = False
                ' Each product's name and company code share index n, which pairs every product
                ' with its company in the script. Escaping single quotes keeps the name inside
                ' its quoted JavaScript literal.
                an = an & "product[" & n & "]='" & Replace(rs5.Fields("name").Value & "", "'", "\'") & "';co2[" & n & "]=" & rs5.Fields("co").Value & ";" & vbCrLf
                rs5.MoveNext()
                n = n + 1
            Loop
            rs5.Close()
            cmd5.CommandText = "select * from comps order by comp"
            rs5 = cmd5.Execute()
            n = 0
            Do While rs5.EOF = False
                ' co1, address and datup are filled in the same alphabetical order as the company
                ' list built later, so index i in these arrays matches option i in that list.
                ' Quotes and line breaks in the address are escaped as in the product names.
                an = an & "co1[" & n & "]=" & rs5.Fields("co").Value & ";address[" & n & "]='" & Replace(Replace(Replace(rs5.Fields("address").Value & "", "'", "\'"), vbCr, "\r"), vbLf, "\n") & "';datup[" & n & "]='" & rs5.Fields("datup").Value & "';" & vbCrLf
                rs5.MoveNext()
                n = n + 1
            Loop
            ' docomp copies the selected company's name, address and date into the text fields,
            ' then refills the product list with only the products whose co2 equals that company's
            ' co1 value.
            an = an & "function docomp(){document.getElementById('conam').value=document.getElementById('comp').options(document.getElementById('comp').selectedIndex).text;" & vbCrLf
            an = an & "document.getElementById('addr').value=address[document.getElementById('comp').selectedIndex];" & vbCrLf
            an = an & "document.getElementById('dat').value=datup[document.getElementById('comp').selectedIndex];" & vbCrLf
            an = an & "document.getElementById('name').options.length=0;for(a=0;a<product.length;a++){" & vbCrLf
            an = an & "if(co2[a]==co1[document.getElementById('comp').selectedIndex]){" & vbCrLf
            an = an & "x=new Option(product[a]);document.getElementById('name').options.add(x)}}}" & vbCrLf
            an = an & "</script></head><body onmousedown='if(event.button==2)alert(" & Chr(34) & "Right Mouse is Disabled" & Chr(34) & ")'>" & vbCrLf
            an = an & "<table><tr><td><select id='comp' onchange='docomp()' SIZE=10 STYLE='height:200;width:260;font-size:12'>"
            ' The comps recordset is rewound and read again, so the option order matches the
            ' script arrays and selectedIndex indexes them correctly.
            rs5.MoveFirst()
            Do While rs5.EOF = False
                an = an & "<option>" & rs5.Fields("comp").Value & "</option>" & vbCrLf
                rs5.MoveNext()
            Loop
            an = an & "</select></td><td><select id='name' SIZE=10 STYLE='height:200;width:260;font-size:12'></select></td>"
            an = an & "<td>What task do you want to do?<br><input type=radio name='what'>Add Company<br>"
            an = an & "<input type=radio name='what'>Edit Company<br>"
            an = an & "<input type=radio name='what'>Delete Company<br>"
            an = an & "<input type=radio name='what'>Add Product<br>"
            an = an & "<input type=radio name='what'>Edit Product<br>"
            an = an & "<input type=radio name='what'>Delete Product"
            an = an & "</td></tr></table>"

            an = an & "Company: <INPUT TYPE='TEXT' name='conam' maxlength=30 STYLE='width:250;background-color:lightgreen;text-align:left'><br>"
            an = an & "Address: <INPUT TYPE='TEXT' name='addr' maxlength=100 STYLE='width:400;background-color:lightgreen;text-align:left'><br>"
            an = an & "Date updated: <INPUT TYPE='TEXT' name='dat' maxlength=10 STYLE='width:100;background-color:lightgreen;text-align:left'> <input type=button VALUE='Check Website' ONCLICK='document.getElementById(" & Chr(34) & "hide" & Chr(34) & ").innerHTML=" & Chr(34) & "visit" & Chr(34) & "' STYLE='height:20;font-size:14'><br>"
            an = an & "Product: <INPUT TYPE='TEXT' maxlength=62 name='prodname' STYLE='width:400;background-color:lightgreen;text-align:left'><br>"
            an = an & "<INPUT TYPE='TEXT' name='url' maxlength=150 STYLE='width:530;background-color:lightgreen;text-align:left'><table>"
            ' Six rows of seven give 42 nutrient cells; for c = 2 the inner loop covers b = 8 to
            ' 14.
            For c = 1 To 6
                an = an & "<TR ALIGN=CENTER STYLE='font-size:12'>"
                For b = 1 + (c - 1) * 7 To c * 7
                    ' The label comes from nn at the position given by nun(b); every input shares
                    ' the name 'n', so an input's place in the table is the only thing that tells
                    ' which nutrient it holds.
                    an = an & "<TD>" & nn(nun(b)) & "</TD><TD><INPUT TYPE='TEXT' MAXLENGTH=7 name='n' STYLE='width:40;background-color:lightgreen;text-align:center'></TD>"
                Next b
                an = an & "</TR>"
            Next c
            an = an & "</table>"
            an = an & "<p style='position:absolute;top:200;left:560'>"
            ' The comps recordset is closed before rs5 is reused for the kinds query.
            rs5.Close()
            cmd5.CommandText = "select distinct kind from kinds order by kind"
            rs5 = cmd5.Execute()
            Do While rs5.EOF = False
                ' One checkbox named 'k' per distinct kind, in alphabetical order, so a checkbox's
                ' position is what identifies its kind.
                an = an & "<input type=checkbox name='k'><span>" & rs5.Fields("kind").Value & "</span><br>"
                rs5.MoveNext()
            Loop
            ' The hidden 'hide' paragraph is where the Check Website button writes its text.
            an = an & "</p><p id='hide' style='visibility:hidden'></p></body></html>"
            ' Reset to -1 each time the page is rebuilt.
            chosenfood = -1
            dowhat = "editprods"
            ' The browser is pointed at blank.htm in the program folder; the markup stays in an
            ' and is not passed to this call.
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
        Catch ex As Exception
            ' Any failure in the queries or the array lookups ends up here with one general
            ' message.
            MsgBox("There was an error accessing the dietprod.mdb file so this screen is not available.")
        End Try
    End Sub
End Class
