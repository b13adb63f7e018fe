Public Class JobTests
    <Fact>
    Public Sub StartOpensTheMainWindow()
        Assert.Equal("JCount", OnForm(Function() Form.Text))
    End Sub

    <Fact>
    Public Sub DroppedDocxGivesARow()
        Drop(Data("sample.docx"))
        Assert.Equal(1, OnForm(Function() Form.ListView1.Items.Count))
        Assert.Equal("14 47 86 33 97", OnForm(Function() String.Join(" ", Form.ListView1.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Take(5).Select(Function(s) s.Text))))
    End Sub
End Class
