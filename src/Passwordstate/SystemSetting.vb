Namespace Passwordstate

    Public Class SystemSetting

        ''' <summary>Loads the row of system settings into the session, each under its column's name.</summary>
        Public Shared Sub QuerySystemSettings()
            Dim Settings As DataTable = Common.Query("SELECT * FROM SystemSettings")
            For Each Column As DataColumn In Settings.Columns
                HttpContext.Current.Session.Item(Column.ColumnName) = Settings.Rows(0)(Column)
            Next
        End Sub

    End Class

End Namespace
