''' <summary>The rules the jobs rest on: the list of values' query, type-ahead, and its ways out.</summary>
Public Class RuleTests
    <Fact>
    Sub ListOfValues_AddsItemDataWhereAndOrderBy()
        Setup({"09:00", "13:30", "18:45"})
        Run("Create table if not exists Lookup (Id int, Name nvarchar(20))")
        ' The table is only created when missing, so rows from an earlier run are cleared to keep
        ' the expected list exact.
        Run("Delete from Lookup")
        ' Id 2 with Beta is inserted twice on purpose.
        For Each row In {New Object() {1, "Alpha"}, New Object() {2, "Beta"}, New Object() {2, "Beta"}, New Object() {3, "Gamma"}}
            Run("Insert into Lookup (Id, Name) Values (@a, @b)", row)
        Next
        Using l As New frmListofValues
            l.Show()
            l.AddListOfValuesForm("Lookup", "Id", "Name", "WHERE Id > 1", "Name DESC")
            ' The WHERE clause drops Alpha (Id 1) and Name DESC sorts the rest, so the expected
            ' order is Gamma, Beta, Beta; the doubled Beta row must still show twice.
            Assert.Equal({"Gamma", "Beta", "Beta"}, l.lstItems.Items.Cast(Of DataRowView).Select(Function(r) r("Name")))
            ' Typing alone, with no click or Enter, is expected to fill the shared Connection
            ' result with the first match.
            l.txtSearch.Text = "b"
            Assert.Equal("Beta", Connection.ListOfValueItem)
            Assert.Equal(2, Connection.ListOfValueItemID)
        End Using
    End Sub

    <Fact>
    Sub TypeAhead_DropsUnmatchedCharacterAndArrowsMove()
        Setup({"09:00", "13:30", "18:45"})
        Using l As frmListofValues = DatabasePicker()
            ' The x matches no name after S, so the test expects it to be removed, leaving S and
            ' selecting Sales.
            l.txtSearch.Text = "Sx"
            Assert.Equal("S", l.txtSearch.Text)
            Assert.Equal("Sales", l.lstItems.Text)
            Raise(l.txtSearch, "OnKeyDown", New KeyEventArgs(Keys.Down))
            Assert.Equal("Stock", l.lstItems.Text)
            Raise(l.txtSearch, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Assert.Equal("Sales", l.lstItems.Text)
        End Using
    End Sub

    <Fact>
    Sub ListOfValues_EscapeLeavesNothingAndDoubleClickPicks()
        Setup({"09:00", "13:30", "18:45"})
        Using l As frmListofValues = DatabasePicker()
            ' With the databases sorted by Name, index 2 is expected to be Stock with ID 3.
            l.lstItems.SelectedIndex = 2
            Raise(l.lstItems, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            Assert.Equal("Stock", Connection.ListOfValueItem)
            Assert.Equal(3, Connection.ListOfValueItemID)
        End Using
        Using l As frmListofValues = DatabasePicker()
            l.txtSearch.Text = "m"
            ' Escape is raised on the form, not the search box, and must clear the result even
            ' though a search was typed.
            Raise(l, "OnKeyDown", New KeyEventArgs(Keys.Escape))
            Assert.Equal("", Connection.ListOfValueItem)
            Assert.Equal(0, Connection.ListOfValueItemID)
        End Using
    End Sub

    ''' <summary>The "Selection" dialog as ChangeTime fills it: the server's databases from sp_helpdb.</summary>
    Private Shared Function DatabasePicker() As frmListofValues
        Dim l As New frmListofValues
        l.Show()
        l.AddListOfValuesForm("sp_helpdb", "dbID", "Name", "", "Name", True, False, True)
        Return l
    End Function
End Class
