' Stand-in for the parts of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility)
' that the form calls; that library is not on this machine. Only the called members are here.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ' Groups menu items under one name with an index per item, as VB6 menu arrays did.
    Public Class MenuItemArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly items As New Dictionary(Of Short, MenuItem)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal item As MenuItem, ByVal index As Short)
            items(index) = item
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Module Support

        ' The program's folder.
        Public Function GetPath() As String
            Return System.IO.Path.GetDirectoryName(GetType(Support).Assembly.Location)
        End Function

        ' ListBox item data, kept beside the items as VB6's ItemData was.
        Private ReadOnly itemData As New ConditionalWeakTable(Of ListBox, List(Of Integer))

        Private Function DataOf(ByVal box As ListBox) As List(Of Integer)
            Dim data As List(Of Integer) = itemData.GetOrCreateValue(box)
            Do While data.Count < box.Items.Count
                data.Add(0)
            Loop
            Return data
        End Function

        Public Function GetItemData(ByVal box As ListBox, ByVal index As Integer) As Integer
            Return DataOf(box)(index)
        End Function

        Public Sub SetItemData(ByVal box As ListBox, ByVal index As Integer, ByVal value As Integer)
            DataOf(box)(index) = value
        End Sub
    End Module
End Namespace
