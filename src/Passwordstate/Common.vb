Namespace Passwordstate

    Public Class Common

        ''' <summary>The styling that a dialog page writes into its head.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">body { font-family: verdana, sans-serif; font-size: 0.8em; color: #777777; } .stLink2 { color: #FFFFFF; background-color: #0066CC; padding: 4px 12px; text-decoration: none; } .stLink2_Disabled { color: #FFFFFF; background-color: #AAAAAA; padding: 4px 12px; text-decoration: none; }</style>"
        End Function

        ''' <summary>The address that the current request comes from.</summary>
        Public Shared Function GetIPAddress() As String
            Return HttpContext.Current.Request.UserHostAddress
        End Function

        ''' <summary>Stores an error's details in the DebugInfo table, and stays on the page.</summary>
        Public Shared Sub AddDebugInfoDataNoRedirect(ByVal Title As String, ByVal Detail As String, ByVal Type As String)
            Query("INSERT INTO DebugInfo (Title, Detail, Type, DebugDate) VALUES (@p0, @p1, @p2, NOW())", Title, Detail, Type)
        End Sub

        ''' <summary>Runs the SQL on the site's database, with the values as the parameters @p0, @p1..., and returns the rows it selects.</summary>
        Friend Shared Function Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Dim Table As New DataTable()
            Using Connection As New MySqlConnection(ConfigurationManager.ConnectionStrings("Security").ConnectionString)
                Dim Command As New MySqlCommand(SQL, Connection)
                For i As Integer = 0 To Values.Length - 1
                    Command.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Connection.Open()
                Table.Load(Command.ExecuteReader())
            End Using
            Return Table
        End Function

    End Class

End Namespace
