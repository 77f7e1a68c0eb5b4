' A stand-in for the host program's library IntraSell_DLL, with only the members that the plug-in
' calls: the local settings store, the database connection, the named values, the log and the
' error handler.

''' <summary>
''' The local settings store: one line "key=value" a setting, in IntraSell.settings beside the
''' program.
''' </summary>
Public Class ClassSettings

    Private ReadOnly FileName As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "IntraSell.settings")

    Private Function Lines() As List(Of String)
        Return If(File.Exists(FileName), File.ReadAllLines(FileName).ToList(), New List(Of String))
    End Function

    ''' <summary>
    ''' Returns the setting, or "" where it isn't set.
    ''' </summary>
    Public Function Read(key As String) As String
        Dim line = Lines().FirstOrDefault(Function(l) l.StartsWith(key & "="))
        Return If(line Is Nothing, "", line.Substring(key.Length + 1))
    End Function

    Public Sub Write(key As String, value As String)
        Dim all = Lines()
        all.RemoveAll(Function(l) l.StartsWith(key & "="))
        all.Add(key & "=" & value)
        File.WriteAllLines(FileName, all)
    End Sub

End Class

''' <summary>
''' The host's database connection, opened on first use.
''' </summary>
Public Module FunctionsDB

    Public CurrentDB As New MySqlConnector.MySqlConnection

End Module

''' <summary>
''' The host's named values, in the table vars of its database.
''' </summary>
Public Module FunctionsVars

    Private Function Query(name As String) As Object
        If CurrentDB.State <> ConnectionState.Open Then CurrentDB.Open()
        Using command As New MySqlConnector.MySqlCommand("SELECT value FROM vars WHERE name = @name", CurrentDB)
            command.Parameters.AddWithValue("@name", name)
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Returns the value, or "" where there is none.
    ''' </summary>
    Public Function VarValue(name As String) As String
        Return If(Query(name)?.ToString(), "")
    End Function

    Public Function ExistsVarValue(name As String) As Boolean
        Return Query(name) IsNot Nothing
    End Function

End Module

Public Module ModuleLog

    ''' <summary>
    ''' Appends a timestamped line to IntraSell.log beside the program.
    ''' </summary>
    Public Sub WriteLog(text As String)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "IntraSell.log"), Now.ToString("s") & " " & text & Environment.NewLine)
    End Sub

End Module

Public Module ModuleErrorHandler

    ''' <summary>
    ''' Logs the error being handled (Err), and shows it in a message box when asked.
    ''' </summary>
    Public Sub HandleAppError(showMessage As Boolean)
        WriteLog("Fehler: " & Err.Description)
        If showMessage Then MessageBox.Show(Err.Description, "Fehler")
    End Sub

End Module
