' Fills a two-column list view with label/value rows built from queued strings. Initialize must
' run first, because ShowSummitData resizes columns 0 and 1 and expects both to exist.
Namespace Controls
Friend Class SummitControl

    Friend Sub Initialize(ByVal Strings As System.Resources.ResourceManager)
        ' Clearing first means repeated calls still leave exactly two columns. A width of -2 sizes
        ' each column to fit its header text.
        lvProperties.Columns.Clear()
        lvProperties.Columns.Add(vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.SettingsGroupColumn), -2, HorizontalAlignment.Left)
        lvProperties.Columns.Add(vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.SettingsNameColumn), -2, HorizontalAlignment.Left)

    End Sub


    Friend Sub ShowSummitData(ByVal Infos As Queue(Of String))
        lvProperties.Items.Clear()
        Dim info() As String
        For Each t As String In Infos
            t = t.Replace("&", "")
            ' Ampersands are removed before splitting. With two or more parts, only the first two
            ' are shown, so "Speed|10|x" yields "Speed:" and "10".
            info = t.Split("|"c)
            If info.Length = 1 Then
                lvProperties.Items.Add(New ListViewItem(New String() {info(0)}))
            Else
                ' A colon is appended only to a non-empty label that does not already end in one
                ' after trimming.
                If Not String.IsNullOrEmpty(info(0)) AndAlso Not info(0).Trim.EndsWith(":") Then
                    info(0) += ":"
                End If
                lvProperties.Items.Add(New ListViewItem(New String() {info(0), info(1)}))
            End If
        Next
        'First time AutoResize ColumnHeaders to max Header size
        If lvProperties.Items.Count = 0 Then
            lvProperties.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            lvProperties.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        Else
            lvProperties.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvProperties.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        End If
    End Sub


End Class
End Namespace
