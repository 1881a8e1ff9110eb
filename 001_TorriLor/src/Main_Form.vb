''' <summary>
''' Главное окно: марки и карточки отчетов выбранной марки. Данные живут в памяти, пока работает программа.
''' </summary>
Public Class Main_Form

    Private ReadOnly Property SelectedBrand As Brand
        Get
            ' Nothing when no item is selected, and also when the selected item is not a Brand.
            Return TryCast(lst_brands.SelectedItem, Brand)
        End Get
    End Property

    Private Sub lst_brands_Format(sender As Object, e As ListControlConvertEventArgs) Handles lst_brands.Format
        Dim mBrand = TryCast(e.ListItem, Brand)
        ' The label reads Caption and Count at formatting time, for example "Audi (3)".
        If mBrand IsNot Nothing Then e.Value = $"{mBrand.Caption} ({mBrand.Count})"
    End Sub

    Private Sub lst_brands_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst_brands.SelectedIndexChanged
        btn_addReport.Enabled = SelectedBrand IsNot Nothing
        ShowReports()
    End Sub

    ''' <summary>
    ''' Перечитывает карточки выбранной марки и подписи марок (число отчетов)
    ''' </summary>
    Private Sub ShowReports()
        ' BeginUpdate and EndUpdate stop the list repainting for each item while it is cleared and
        ' refilled.
        lst_reports.BeginUpdate()
        lst_reports.Items.Clear()
        ' The list box holds the Report objects themselves, so a report edited in place only needs
        ' a repaint to show its changes.
        If SelectedBrand IsNot Nothing Then lst_reports.Items.AddRange(SelectedBrand.ReportList.ToArray())
        lst_reports.EndUpdate()
        lst_brands.Invalidate()
    End Sub

    Private Sub lst_reports_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lst_reports.DrawItem
        Using back As New SolidBrush(lst_reports.BackColor)
            ' The background is cleared for every call, including index -1, which the owner-drawn
            ' list sends when it has no items.
            e.Graphics.FillRectangle(back, e.Bounds)
        End Using
        If e.Index < 0 Then Return
        ' Each Report draws its own card and gets the full client width to lay out in.
        DirectCast(lst_reports.Items(e.Index), Report).DrawReportItem(e, lst_reports.ClientSize.Width)
    End Sub

    Private Sub btn_addBrand_Click(sender As Object, e As EventArgs) Handles btn_addBrand.Click
        Using dlg As New Caption_Dlg With {.Text = "Новая марка", .Caption = "Наименование марки"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim brands = lst_brands.Items.Cast(Of Brand)()
            ' Id is the largest existing Id plus 1, or 1 for the first brand. Example: Ids 1 and 4
            ' give 5.
            Dim mBrand As New Brand(dlg.TextValue) With {.Id = If(brands.Any(), brands.Max(Function(b) b.Id) + 1, 1)}
            lst_brands.Items.Add(mBrand)
            lst_brands.SelectedItem = mBrand
        End Using
    End Sub

    Private Sub btn_addReport_Click(sender As Object, e As EventArgs) Handles btn_addReport.Click
        Dim mBrand = SelectedBrand
        If mBrand Is Nothing Then Return
        ' The new report is only added to the brand after the dialog returns OK, so Cancel
        ' discards it.
        Dim mReport As New Report(mBrand.Id, mBrand.Caption)
        Using dlg As New EditReport_Dlg(mReport) With {.Text = "Новый отчет"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
        End Using
        mBrand.ReportList.Add(mReport)
        ShowReports()
        lst_reports.SelectedItem = mReport
    End Sub

    Private Sub lst_reports_DoubleClick(sender As Object, e As EventArgs) Handles lst_reports.DoubleClick
        Dim mReport = TryCast(lst_reports.SelectedItem, Report)
        If mReport Is Nothing Then Return
        Using dlg As New EditReport_Dlg(mReport) With {.Text = "Отчет"}
            ' The dialog gets the same Report object, so on OK a repaint is enough to show the
            ' changed card.
            If dlg.ShowDialog(Me) = DialogResult.OK Then lst_reports.Invalidate()
        End Using
    End Sub

    Private Sub btn_about_Click(sender As Object, e As EventArgs) Handles btn_about.Click
        Using dlg As New Info_dlg()
            dlg.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btn_sendLogs_Click(sender As Object, e As EventArgs) Handles btn_sendLogs.Click
        ' The log window is built in code; SendLogs_Control fills it and does the work.
        Using dlg As New Form With {.Text = "Отправить логи", .Size = New Size(520, 360), .StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.FixedToolWindow}
            dlg.Controls.Add(New LData.SendLogs_Control With {.Dock = DockStyle.Fill})
            dlg.ShowDialog(Me)
        End Using
    End Sub
End Class
