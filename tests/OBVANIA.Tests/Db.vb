Imports MySql.Data.MySqlClient

''' <summary>Test helper: sets up and reads rows of uts_DMS directly, apart from the program.</summary>
Public Module Db
    Private Const Connection As String = "server=127.0.0.1;port=3306;database=uts_DMS;user id=uts_DMS_Manager;password=YOUR_DB_PASSWORD;CharSet=utf8"

    ''' <summary>Runs sql with the values bound as @p0, @p1, ... and returns the first cell.</summary>
    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using conn As New MySqlConnection(Connection), cmd As New MySqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A fresh account named name (password pw, 登录 开启) with rights (default 禁止) set by column.</summary>
    Public Sub Account(name As String, pw As String, Optional login As String = "开启", Optional rights As String = "")
        Scalar("DELETE FROM `帐号表` WHERE `帐号` = @p0", name)
        Scalar("INSERT INTO `帐号表` (`帐号`, `密码`, `登录`) VALUES (@p0, @p1, @p2)", name, pw, login)
        For Each pair In rights.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim kv = pair.Split("="c)
            Scalar("UPDATE `帐号表` SET `" & kv(0) & "` = @p1 WHERE `帐号` = @p0", name, kv(1))
        Next
    End Sub
End Module
