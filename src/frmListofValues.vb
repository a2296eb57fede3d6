' A lookup dialog fills a list box from a query, lets the user move to a row by typing its leading
' text, and returns the chosen row's display text and value through ListOfValueItem and
' ListOfValueItemID. Callers run AddListOfValuesForm first to bind the rows and set the display
' and value columns, which every other handler reads. The search box drives the list selection
' with arrow keys or prefix matching, and a matching prefix already stores both results. Enter or
' double-click commits the selected row and closes; Escape clears both results and closes.
Imports System.ComponentModel
Public Class frmListofValues
    ''' <summary>
    ''' Enter commits a row only while this is True.
    ''' </summary>
    Dim shouldmove As Boolean = True
    Private Sub frmListofValues_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        txtSearch.Focus()
        ' Puts the caret after any existing search text so typing appends to it.
        txtSearch.SelectionStart = txtSearch.TextLength + 1
    End Sub
    Private Sub frmListofValues_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        On Error GoTo err_keydown
        If e.KeyCode = Keys.Escape Then
            ListOfValueItem = ""
            ListOfValueItemID = 0
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter And shouldmove = True And lstItems.SelectedIndex >= 0 Then
            Dim result As DataRowView = lstItems.Items.Item(lstItems.SelectedIndex)
            Dim row As DataRow = result.Row
            Dim protextboxValue As String = row.Item(lstItems.DisplayMember).ToString
            Dim proValue As String = ""
            ' ValueMember is empty when no ItemData column was bound, so the ID stays 0.
            If lstItems.ValueMember <> "" Then proValue = row.Item(lstItems.ValueMember).ToString
            ListOfValueItem = ""
            ListOfValueItemID = 0
            ListOfValueItem = protextboxValue
            If lstItems.ValueMember <> "" Then ListOfValueItemID = proValue
            Me.Close()
        Else
            Exit Sub
        End If
        Exit Sub
err_keydown:
        ' Any error is shown in a message box rather than raised to the caller.
        MsgBox(Err.Description, , Err.Number)
    End Sub
    Public Sub AddListOfValuesForm(ByVal TableName As String, ByVal ItemData As String, ByVal ItemName As String, ByVal WHERE As String, ByVal ORDERBY As String, Optional ByVal vDistinctRecord As Boolean = False, Optional ByVal vMultiPleField As Boolean = False, Optional ByVal isSqlProcedure As Boolean = False)
        openConnection()
        Dim sql As String
        If isSqlProcedure = False Then
            ' Example: TableName "Items", ItemName "Name", ItemData "ID", WHERE "WHERE Active=1",
            ' ORDERBY "Name" gives "SELECT  Name ,ID FROM Items WHERE Active=1 order by Name", so
            ' WHERE must carry its own keyword.
            sql = "SELECT " & IIf(vDistinctRecord, " DISTINCT ", " ") & ItemName
            ' The alias lets ItemName be an expression over several columns while the list still
            ' binds to one named column.
            If vMultiPleField = True Then sql &= " AS ItemName"
            If ItemData <> "" Then sql &= " ," & ItemData
            sql = sql & " FROM " & TableName & " " & WHERE
            If ORDERBY <> "" Then sql &= " order by " & ORDERBY
        Else
            ' TableName holds the whole command text here; WHERE and ORDERBY are ignored, but
            ' ItemData and ItemName still choose the bound columns.
            sql = TableName
        End If
        Dim dsDataSet As DataSet = Return_DataSet(sql)
        lstItems.DataSource = dsDataSet.Tables(0)
        If ItemData <> "" Then lstItems.ValueMember = ItemData
        If vMultiPleField = True Then
            lstItems.DisplayMember = "ItemName"
        ElseIf vMultiPleField = False Then
            lstItems.DisplayMember = ItemName
        End If
        lstItems.Refresh()
        ' Clears the selection that binding makes, so no row starts out chosen.
        If lstItems.Items.Count > 0 Then lstItems.SelectedIndex = -1
        dsDataSet = Nothing
        CloseConnection()
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Down Then
            ' Down stops at the last row; from no selection (-1) it moves to the first row.
            If lstItems.SelectedIndex < (lstItems.Items.Count - 1) Then
                lstItems.SelectedIndex = lstItems.SelectedIndex + 1
                lstItems.TopIndex = lstItems.SelectedIndex
            End If
            txtSearch.SelectionStart = txtSearch.TextLength
        ElseIf e.KeyCode = Keys.Up Then
            If lstItems.SelectedIndex > 0 Then
                lstItems.SelectedIndex = lstItems.SelectedIndex - 1
                lstItems.TopIndex = lstItems.SelectedIndex
            End If
            txtSearch.SelectionStart = txtSearch.TextLength + 1
        End If
    End Sub

    Public Sub txtSearch_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSearch.TextChanged
        ' Blank text leaves the current selection as it is.
        If Trim(txtSearch.Text) = "" Then Return
        Dim strCount As Integer = 1
        Dim protextboxValue As String = ""
        Dim proValue As String = ""
        Dim i As Integer
        ' Linear scan where the first row whose display text begins with the typed text, ignoring
        ' case, wins.
        For i = 0 To lstItems.Items.Count - 1
            proValue = ""
            Dim result As DataRowView = lstItems.Items.Item(i)
            Dim row As DataRow = result.Row
            protextboxValue = row.Item(lstItems.DisplayMember).ToString
            If lstItems.ValueMember <> "" Then proValue = row.Item(lstItems.ValueMember).ToString
            ' Rows shorter than the typed text are skipped without touching strCount.
            If protextboxValue.Length >= txtSearch.TextLength Then
                If UCase(protextboxValue.Substring(0, txtSearch.TextLength)) = UCase(txtSearch.Text) Then
                    ListOfValueItem = ""
                    ListOfValueItemID = 0
                    lstItems.DrawMode = DrawMode.Normal
                    lstItems.SelectedIndex = i
                    lstItems.TopIndex = i
                    ListOfValueItem = protextboxValue
                    If lstItems.ValueMember <> "" Then ListOfValueItemID = proValue
                    strCount = 1
                    Exit For
                Else
                    strCount = 0
                End If
            End If
        Next
        ' When no row of sufficient length matched, the last typed character is dropped; setting
        ' Text re-runs this handler on the shorter text, e.g. rows "Apple" and "Banana" turn "Ax"
        ' into "A" and select Apple.
        If txtSearch.TextLength > 0 And strCount = 0 Then
            txtSearch.Text = txtSearch.Text.Substring(0, txtSearch.TextLength - 1)
        End If
        txtSearch.SelectionStart = txtSearch.TextLength
    End Sub

    Private Sub lstItems_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lstItems.MouseDoubleClick
        ' A double-click with no selected row leaves the dialog open.
        If lstItems.SelectedIndex < 0 Then Exit Sub
        Dim result As DataRowView = lstItems.Items.Item(lstItems.SelectedIndex)
        Dim row As DataRow = result.Row
        Dim protextboxValue As String = row.Item(lstItems.DisplayMember).ToString
        Dim proValue As String = ""
        If lstItems.ValueMember <> "" Then proValue = row.Item(lstItems.ValueMember).ToString
        ListOfValueItem = ""
        ListOfValueItemID = 0
        ListOfValueItem = protextboxValue
        If lstItems.ValueMember <> "" Then ListOfValueItemID = proValue
        Me.Close()
    End Sub

End Class
