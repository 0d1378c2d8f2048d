' Wraps database backup, dump, restore, script execution and application default-setting
' operations as Boolean-returning calls. Each public function delegates to one helper on either
' the database utilities object or the application utilities object, both created in the
' constructor and kept for the instance's lifetime. A call returns True when its helper completes
' without throwing. Any exception goes to the shared error handler in renriZa.renriZaVariables and
' the function returns False, so callers learn only success or failure, not the error itself.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports MySqlBackup

Public Class galreniaToolsMethods

    ''' <summary>
    ''' Used by the backup, copy, dump, restore and script functions, and set once in the
    ''' constructor.
    ''' </summary>
    Dim dbsUtil As galreniaDatabaseUtilities
    ''' <summary>
    ''' Used by the three defaults functions.
    ''' </summary>
    Dim appUtil As applicationUtilities

    Public Sub New()
        dbsUtil = New galreniaDatabaseUtilities
        appUtil = New applicationUtilities
    End Sub

    ''' Admin Tools, Backup and Restore
    Public Function talderexBackUpAllDatabases(ByVal BackupDirectory As String, Optional ByVal arrStringOf() As String = Nothing) As Boolean
        ' Assigning 0 to the Boolean result converts to False, so the result reads as failure
        ' until the helper call returns.
        talderexBackUpAllDatabases = 0
        Try
            ' arrStringOf is passed through unchanged, and is Nothing when the caller omits it.
            dbsUtil._BackUpAllDatabases(BackupDirectory, arrStringOf)
            talderexBackUpAllDatabases = True
            Return talderexBackUpAllDatabases
        Catch ex As Exception
            ' The exception is handed to the shared error handler instead of being rethrown, so
            ' the caller receives only False.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    Public Function talderexBackUpCopyFolder(ByVal BackupVariables As String) As Boolean
        talderexBackUpCopyFolder = 0
        Try
            dbsUtil._BackUpCopyFolder(BackupVariables)
            talderexBackUpCopyFolder = True
            Return talderexBackUpCopyFolder
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    Public Function talderexBackUpDump(ByVal BackupDirectory As String) As Boolean
        talderexBackUpDump = False
        Try
            dbsUtil._talderexBackUpDumpNew(BackupDirectory)
            talderexBackUpDump = True
            Return talderexBackUpDump
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    Public Function talderexRestoreAllDatabases(ByVal resDirectory As String) As Boolean
        talderexRestoreAllDatabases = False
        Try
            ' An empty string is always passed as the helper's second argument, so callers cannot
            ' supply that value.
            dbsUtil._RestoreAllDatabases(resDirectory, "")
            talderexRestoreAllDatabases = True
            Return talderexRestoreAllDatabases
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    Public Function talderexExecuteFile(ByVal resDirectory As String) As Boolean
        talderexExecuteFile = False
        Try
            dbsUtil._ExecuteScyptFile(resDirectory)
            ' This function has no explicit Return, so it returns its name variable, which holds
            ' True at this point.
            talderexExecuteFile = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function

    Public Function talderexTerminalDefaults() As Boolean
        talderexTerminalDefaults = False
        Try
            ' As in the script function, the result is True only if the helper call did not throw.
            appUtil._talderexTerminalDefaults()
            talderexTerminalDefaults = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
    Public Function talderexDefaultSet() As Boolean
        talderexDefaultSet = False
        Try
            appUtil._talderexDefaultSet()
            talderexDefaultSet = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
    Public Function talderexClientDefaults() As Boolean
        talderexClientDefaults = False
        Try
            appUtil._talderexClientDefaults()
            talderexClientDefaults = True
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
End Class
