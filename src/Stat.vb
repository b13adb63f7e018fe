''' <summary>
''' Reads and writes named counts shown in MainForm.ListView2, finding each row by its text and
''' using its second column as the value.
''' </summary>
Public Class Stat
    Private Shared lv As System.Windows.Forms.ListView = MainForm.ListView2

    Private Shared Function sitem(ByVal name As String) As ListViewItem.ListViewSubItem
        Return lv.FindItemWithText(name).SubItems(1)
    End Function

    Public Shared Property Item(ByVal name As String) As UInt32
        Get
            ' An empty cell reads as zero; any other text converts to UInt32.
            If sitem(name).Text = "" Then
                Return 0
            End If
            Return sitem(name).Text
        End Get
        Set(ByVal value As UInt32)
            sitem(name).Text = value
        End Set
    End Property

    Public Shared Sub Clear()
        For Each l As ListViewItem In lv.Items
            l.SubItems(1).Text = Nothing
        Next
    End Sub
End Class
