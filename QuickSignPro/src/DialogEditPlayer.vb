''' <summary>
''' Edits a player's name, IP address, description and custom fields. OK writes them to the
''' player table and to the PlayerObj, then refreshes the player's tree node.
''' </summary>
Public Class DialogEditPlayer

    Public Sub EditPlayer(ByVal p As PlayerObj)
        Dim dt As DTPlayerInfo = Main.DataManager.DataTablePlayerInfo
        Dim row As DataRow = dt.Table.Rows.Find(p.MACAddress)
        If IsNothing(row) Then Return

        lblMACAddress.Text = p.MACAddress
        tbName.Text = p.PlayerName
        tbIPAddress.Text = p.IPAddress
        tbDescription.Text = p.Description
        tbCustomField1.Text = dt.GetData(row, DTPlayerInfo.cIndex.custom_field_1, "")
        tbCustomField2.Text = dt.GetData(row, DTPlayerInfo.cIndex.custom_field_2, "")
        If Me.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return

        ' UpdatePlayer applies all pending changes of the table, the custom fields included.
        dt.SetData(row, DTPlayerInfo.cIndex.custom_field_1, tbCustomField1.Text)
        dt.SetData(row, DTPlayerInfo.cIndex.custom_field_2, tbCustomField2.Text)
        PlayerDataObj.Instance().UpdatePlayer(p.MACAddress, tbName.Text, tbIPAddress.Text, tbDescription.Text)
        p.PlayerName = tbName.Text
        p.IPAddress = tbIPAddress.Text
        p.Description = tbDescription.Text
        Main.UpdateTreeViewNode(p)
        Main.ReloadIdleStatusMonitor()
    End Sub
End Class
