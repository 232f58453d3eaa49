' Export bookmarks to XML and to a TreeView.
Imports System.Xml.Linq

''' <summary>
''' Each test builds its own control with Host and ends with Close, so no open document or form
''' carries over into the next test.
''' </summary>
Public Class BookmarkTests

    <Fact>
    Public Sub ExportsEveryTitleWithItsPageToXml()
        Dim view As pdfview = Host()
        Dim xml As String = NewPath("xml")
        ' With no document open the export must fail; the same path is reused below, so the later
        ' successful export comes from the outlined document alone.
        Assert.False(view.ExportBookmarksToXMLFile(xml))
        Assert.True(view.OpenPDF(MakeOutlined()))
        Assert.True(view.ExportBookmarksToXMLFile(xml))
        ' Each Title element is keyed by its own first text node, trimmed, not by its children's
        ' text; ToDictionary throws on a repeated key, so the fixture's five titles must stay
        ' distinct.
        Dim titles As Dictionary(Of String, XElement) = XDocument.Load(xml).Descendants("Title").ToDictionary(Function(t) t.Nodes().OfType(Of XText)().First().Value.Trim())
        Assert.Equal({"A", "B", "B.1", "B.1.a", "B.2"}, titles.Keys)
        ' Only the part of the Page attribute before the first space is compared, in document
        ' order: A on 1, B and B.1 on 2, B.1.a and B.2 on 3, as MakeOutlined builds them.
        Assert.Equal({"1", "2", "2", "3", "3"}, titles.Values.Select(Function(t) t.Attribute("Page").Value.Split(" "c)(0)))
        ' Nesting is checked by element identity: a child's XML parent must be the very element of
        ' its outline parent.
        Assert.Same(titles("B.1"), titles("B.1.a").Parent)
        Assert.Same(titles("B"), titles("B.2").Parent)
        Close(view)
    End Sub

    <Fact>
    Public Sub HangsEachBookmarkUnderItsParentInATreeView()
        Dim view As pdfview = Host()
        Dim tree As New TreeView
        Assert.True(view.OpenPDF(MakePdf(1)))
        Assert.False(view.ExportBookmarksToTreeView(tree, False))
        Assert.Equal(0, tree.Nodes.Count)
        Assert.True(view.OpenPDF(MakeOutlined()))
        Assert.True(view.ExportBookmarksToTreeView(tree, True))
        Dim root As TreeNode = tree.Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal("Bookmarks", root.Text)
        Dim shape As Func(Of TreeNode, String) = Nothing
        ' shape is declared first and assigned after, so the lambda can call itself; it renders a
        ' node as text@tag, then its children in brackets, recursively.
        shape = Function(node) node.Text & "@" & CStr(node.Tag) & If(node.Nodes.Count = 0, "", "(" & String.Join(",", node.Nodes.Cast(Of TreeNode)().Select(shape)) & ")")
        Assert.Equal("Bookmarks@1(A@1,B@2(B.1@2(B.1.a@3),B.2@3))", shape(root))
        ' Neither a document without bookmarks nor no document at all leaves the last tree shown.
        Assert.True(view.OpenPDF(MakePdf(1)))
        ' A failed export must also empty a tree filled by an earlier export.
        Assert.False(view.ExportBookmarksToTreeView(tree, False))
        Assert.Equal(0, tree.Nodes.Count)
        Assert.True(view.OpenPDF(MakeOutlined()))
        Assert.True(view.ExportBookmarksToTreeView(tree, False))
        view.UnloadPDF()
        ' Once the document is unloaded, the export fails like it does for a document without an
        ' outline.
        Assert.False(view.ExportBookmarksToTreeView(tree, False))
        Close(view)
    End Sub

End Class
