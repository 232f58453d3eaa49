''' <summary>
''' One bookmark on its way into a TreeView: ExportBookmarksToTreeView fills these, and
''' PopulateTreeView hangs each under the item whose Id is its ParentId.
''' </summary>
Public Class TreeViewItem
    Public Id As Int32
    Public ParentId As Int32
    Public Text As String
    Public Page As String
End Class
