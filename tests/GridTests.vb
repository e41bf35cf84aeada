''' <summary>
''' Exercises the archive form's grid: removing empty rows after a read by index, the cell
''' comparison used for sorting, and CSV export of marked columns from selected rows. Each test runs
''' inside WithForm. Where Mono's grid raises different events from .NET's, the tests call the
''' form's handlers directly, either by raising OnSortCompare or by invoking private members through
''' reflection.
''' </summary>
Public Class GridTests
    <Fact>
    Public Sub DeleteEmptyRemovesRowsPastTheArchive()
        WithForm(Sub(F)
                     ' Reads indices 98 through 101; rows for indices past the archive stay empty,
                     ' so only 98 and 99 should survive the delete.
                     ArchiveTests.ReadByIndex(F, "MODBUS", "98", "101")
                     F.TSDeleteEmptyButton.PerformClick()
                     ' Cell 1 holds the record index, which is what identifies the surviving rows.
                     Assert.Equal({"98", "99"}, F.DataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(R) CStr(R.Cells(1).Value)))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Mono's grid sorts a header click by its own comparison and never raises SortCompare, so
    ''' the form's comparison is asked directly, as the grid would ask it.
    ''' </summary>
    <Fact>
    Public Sub SortComparesIntegersNumbersAndDates()
        WithForm(Sub(F)
                     Dim Compare As Func(Of DataGridViewColumn, Object, Object, Integer) =
                         Function(Column, A, B)
                             ' Rows 0 and 1 are passed as the two row indices so the event looks
                             ' like an ordinary comparison of two cells.
                             Dim E As New DataGridViewSortCompareEventArgs(Column, A, B, 0, 1)
                             Raise(F.DataGridView, "OnSortCompare", E)
                             Assert.True(E.Handled)
                             ' Only the sign is kept, since a comparer may return any magnitude.
                             Return Math.Sign(E.SortResult)
                         End Function
                     ' As numbers 10 sorts after 9, although as text "10" would sort first.
                     Assert.Equal(1, Compare(F.ArchiveIndexColumn, "10", "9"))
                     ' Both the point and the comma are accepted as the decimal separator, so 8.75
                     ' sorts before 10 even though the text "8" sorts after "1".
                     Assert.Equal(-1, Compare(F.VFColumn, "8.750000", "10,000000"))
                     ' These are day-first timestamps; the one in the later year must sort after,
                     ' although its text starts with a smaller day.
                     Assert.Equal(1, Compare(F.ArchiveTimeColumn, "02.01.2026 0:00:00", "31.12.2025 23:00:00"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Mono's grid raises only ColumnHeaderMouseClick for a click on a header, so the form's
    ''' CellMouseClick handler is handed the header click that .NET's grid would raise.
    ''' </summary>
    Private Shared Sub RightClickHeader(F As OBNOZO.TORRATIA2ArchiveForm, Column As Integer)
        ' Row index -1 marks a header click; the right button is what toggles a column's export
        ' mark.
        GetType(OBNOZO.TORRATIA2ArchiveForm).GetMethod("DataGridView_CellMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F, {F.DataGridView, New DataGridViewCellMouseEventArgs(Column, -1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))})
    End Sub

    <Fact>
    Public Sub ExportWritesMarkedColumnsOfSelectedRows()
        WithForm(Sub(F)
                     ArchiveTests.ReadByIndex(F, "DCON", "1", "3")
                     For Each Column As DataGridViewColumn In F.DataGridView.Columns
                         ' Headers drawn in RoyalBlue count as marked, so right-clicking each one
                         ' clears every mark before the checks below.
                         If Column.HeaderCell.Style.ForeColor = Color.RoyalBlue Then RightClickHeader(F, Column.Index)
                     Next
                     ' With nothing selected, the row check fires before the column check.
                     F.DataGridView.ClearSelection()
                     F.TSCSVExportButton.PerformClick()
                     Assert.Equal("Не выбрано ни одной строки для экспорта.", Messages.Last())
                     ' Rows 0 and 2 hold indices 1 and 3, which are the rows expected in the file.
                     F.DataGridView.Rows(0).Selected = True
                     F.DataGridView.Rows(2).Selected = True
                     F.TSCSVExportButton.PerformClick()
                     Assert.Equal("Не выбрано ни одного столбца для экспорта.", Messages.Last())
                     RightClickHeader(F, 1)
                     RightClickHeader(F, 3)
                     ' The old file is deleted so the read below reflects only this export.
                     Dim Path = IO.Path.Combine(Logs, "export.csv")
                     IO.File.Delete(Path)
                     F.SaveFileDialog.FileName = Path
                     ' GetData2Export is called directly, and its result is handed to the
                     ' background worker as the third argument.
                     Dim Data = GetType(OBNOZO.TORRATIA2ArchiveForm).GetMethod("GetData2Export", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F, Nothing)
                     RunJob(F, Sub() F.BackgroundWorker.RunWorkerAsync(New Object() {3, 1, Data}))
                     ' Code page 1251 is used to read the Cyrillic header row; fields are joined
                     ' with semicolons and the volume keeps six decimals with a point.
                     Assert.Equal({"Индекс записи;Накопленный прямой объем, м3", "1;1.250000", "3;3.750000"}, IO.File.ReadAllLines(Path, Text.Encoding.GetEncoding(1251)))
                 End Sub)
    End Sub
End Class
