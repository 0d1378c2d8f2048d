Imports System, System.IO
Imports System.Data, System.Text, System.Threading
Imports MySql.Data, MySql.Data.MySqlClient
Imports System.IO.Compression
Imports System.Reflection.Assembly
Imports renriZa.renriZaVariables

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

#Region "Dump Import"

    ''' <summary>
    ''' Fetches table dumps from a remote sync server and loads them into the local database in two
    ''' routines that share the logString log buffer, the pb1 progress bar, syncCancel and the cPnl
    ''' web helper. dump_importRecords clears a remote folder and four local working folders. It
    ''' then calls a remote web script to build one dump per tracked table for update_flagOf,
    ''' downloads one .sql file per row of trackTblOf, and executes each file locally.
    ''' dump_importPreviousMissing calls a second script, downloads one file for each name found in
    ''' the local selectprevious folder, and executes every file in importpreviousdump.
    ''' dump_importRecords empties selectprevious and importpreviousdump, so the names in
    ''' selectprevious must be put there before dump_importPreviousMissing runs. Both routines
    ''' return False on a failed step, a cancel or an exception, and neither undoes the steps
    ''' already done.
    ''' </summary>
    Public Function dump_importRecords(ByVal update_flagOf As String, ByVal trackTblOf As DataTable) As Boolean

        ' Any exception from here on is logged, passed to talderexErrorHandler and turned into
        ' False; files already deleted or imported stay that way.
        Try

            Dim dnlDir, dnlFile, dnlURL As String

            'Prepare Files in wsf
            Dim isaiDir As String = "/clients/" & galreniaDictionary("clientName") & "/uploadServer/selectprevious/"
            ' isaiDir is only written to the log; the remote clear below receives Nothing rather
            ' than this path.
            logString = isaiDir : rtbWrite(logString, True, True, "actlog")

            'Remove existing file import
            logString = "Clear Files in Remote" : rtbWrite(logString, False, True, "actlog")
            ' The remote clear must succeed before any local folder is touched; on failure the
            ' method returns False with local files intact.
            If cPnl.isaisclearWebFiles(Nothing, "IPSYNC") = False Then
                logString = " --> Failed" : rtbWrite(logString, True, False, "actlog")
                Return False
            End If
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")

            'Prepare Local Folder
            Dim rootDir, galreniaDir As String

            ' Only the configured server path is lowercased, then "ipdatasync/" is appended; a
            ' serverpath of "D:/Data" gives "d:/data/ipdatasync/".
            rootDir = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/" : rootDir = rootDir & "ipdatasync/"

            galreniaDir = String.Empty
            ' Each of the four working folders below is created if missing and then emptied, so
            ' later downloads never mix with files left from an earlier run.
            galreniaDir = rootDir & _
                       talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & _
                       "/" & _
                       "selectprevious" & _
                       "/"
            logString = galreniaDir : rtbWrite(logString, True, True, "actlog")

            'Remove existing file import
            logString = "Clear Files" : rtbWrite(logString, False, True, "actlog")
            If Directory.Exists(galreniaDir) = False Then Directory.CreateDirectory(galreniaDir)
            ' Directory.GetFiles lists top-level files only, so subfolders survive; a file that
            ' cannot be deleted throws and ends the method through the Catch.
            For Each galreniaFile In Directory.GetFiles(galreniaDir)
                File.Delete(galreniaFile)
            Next
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")

            galreniaDir = rootDir & _
                       talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & _
                       "/" & _
                       "dumpexportrsync" & _
                       "/"
            logString = galreniaDir : rtbWrite(logString, True, True, "actlog")

            'Remove existing file import
            logString = "Clear Files" : rtbWrite(logString, False, True, "actlog")
            If Directory.Exists(galreniaDir) = False Then Directory.CreateDirectory(galreniaDir)
            For Each galreniaFile In Directory.GetFiles(galreniaDir)
                File.Delete(galreniaFile)
            Next
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")

            ' This path must stay equal to dnlDir built further down, because it is the folder the
            ' table dumps are downloaded into and read back from.
            galreniaDir = rootDir & _
                       talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & _
                       "/" & _
                       "importremotedump" & _
                       "/"
            logString = galreniaDir : rtbWrite(logString, True, True, "actlog")

            'Remove existing file import
            logString = "Clear Files" : rtbWrite(logString, False, True, "actlog")
            If Directory.Exists(galreniaDir) = False Then Directory.CreateDirectory(galreniaDir)
            For Each galreniaFile In Directory.GetFiles(galreniaDir)
                File.Delete(galreniaFile)
            Next
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")

            ' This is the folder dump_importPreviousMissing downloads into and then executes in
            ' full, so clearing it here keeps stale dumps out of that import.
            galreniaDir = rootDir & _
                       talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & _
                       "/" & _
                       "importpreviousdump" & _
                       "/"
            logString = galreniaDir : rtbWrite(logString, True, True, "actlog")

            'Remove existing file import
            logString = "Clear Files" : rtbWrite(logString, False, True, "actlog")
            If Directory.Exists(galreniaDir) = False Then Directory.CreateDirectory(galreniaDir)
            For Each galreniaFile In Directory.GetFiles(galreniaDir)
                File.Delete(galreniaFile)
            Next
            logString = " --> Done" : rtbWrite(logString, True, False, "actlog")

            'Checking..
            If syncCancel() = True Then Return False

            'Prepare Files in Remote
            Dim importFile As String
            importFile = String.Empty
            ' The script URL is webPath, webSyncFilesFolder plus "/", then the
            ' fileImportRemoteDump script name; values are joined without any URL encoding.
            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webPath", "", "")
            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webSyncFilesFolder", "", "") & "/"

            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "fileImportRemoteDump", "", "")
            ' Each query pair is written with a trailing "&" and the last one is cut at the Remove
            ' below; "...&clientid=c1&" becomes "...&clientid=c1".
            importFile = importFile & "?"
            importFile = importFile & "fromdbname" & "=" & talderexGV.talderexDatabaseName("def", True, "") & "&"
            ' update_flagOf is passed through verbatim as the syncdate the remote script dumps
            ' against.
            importFile = importFile & "syncdate" & "=" & update_flagOf & "&"
            importFile = importFile & "clientid" & "=" & galreniaDictionary("clientName") & "&"
            importFile = importFile.Remove(importFile.Length - 1)

            logString = "Import From Remote" : rtbWrite(logString, True, True, "actlog")
            logString = importFile : rtbWrite(logString, True, True, "actlog")

            logString = "Prepare Files to Import" : rtbWrite(logString, False, True, "actlog")
            Dim rrTALDEREX As String = cPnl.isaisrunWebFile(importFile, "IPSYNC")
            ' The reply is trimmed and compared case-insensitively with "DumpCompleted"; any other
            ' text, such as an error message from the script, is logged and aborts before any
            ' download.
            If rrTALDEREX.Trim.ToLower <> "DumpCompleted".ToLower Then
                logString = " --> Failed -- " & rrTALDEREX : rtbWrite(logString, True, False, "actlog")
                Return False
            End If
            logString = " --> Done -- " & rrTALDEREX : rtbWrite(logString, True, False, "actlog")

            'Download Files
            logString = "Download of Prepared Files - Started" : rtbWrite(logString, True, True, "actlog")

            Dim fPath As String = "importremotedump"

            dnlURL = String.Empty
            ' No separator is inserted between WebPath and "clients/", so the result is WebPath +
            ' "clients/<clientName>/" + serverDownloadFolder + "/importremotedump/".
            dnlURL = dnlURL & _
                     talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "WebPath", "", "")
            dnlURL = dnlURL & "clients/"
            dnlURL = dnlURL & (galreniaDictionary("clientName")) & "/"
            dnlURL = dnlURL & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "serverDownloadFolder", "", "") & "/"
            dnlURL = dnlURL & fPath & "/"

            dnlDir = String.Empty
            ' dnlDir rebuilds the local importremotedump folder cleared above, using the same
            ' serverpath, clientDownloadFolder and fPath parts.
            dnlDir = dnlDir & _
                     talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            dnlDir = dnlDir & "ipdatasync/"
            dnlDir = dnlDir & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/"
            dnlDir = dnlDir & fPath & "/"

            dnlFile = String.Empty
            importFile = String.Empty

            ' With zero rows in trackTblOf both loops are skipped and the method returns True
            ' after only clearing folders.
            pb1.Maximum = trackTblOf.Rows.Count : pb1.Value = 0

            'Import The Update Files
            For Each rowFile As DataRow In trackTblOf.Rows

                ' Cancellation is checked before each download, so files already fetched stay on
                ' disk and nothing is imported.
                If syncCancel() = True Then Return False

                dnlFile = dnlURL
                ' The row's fldtblname names the file on both sides; a table "orders" is fetched
                ' from dnlURL + "orders.sql" and saved as dnlDir + "orders.sql".
                dnlFile = dnlFile & rowFile.Item("fldtblname") & ".sql"

                importFile = dnlDir
                importFile = importFile & rowFile.Item("fldtblname") & ".sql"

                logString = rowFile.Item("fldtblname") & ", " : rtbWrite(logString, False, False, "actlog")
                ' The first failed download returns False, so the import loop below runs only when
                ' every table file arrived.
                If (cPnl.isaisdownloadWebFile(dnlFile, importFile, "IPSYNC") = False) Then
                    logString = " --> Failed - " & dnlFile : rtbWrite(logString, True, False, "actlog")
                    Return False
                Else
                    logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                End If

                pb1.Value += 1

            Next

            logString = "Download of Prepared Files - Completed" : rtbWrite(logString, True, True, "actlog")

            'Insert Files into 
            logString = "Insert Records to DB - Started" : rtbWrite(logString, True, True, "actlog")

            Dim chkResult As Integer = 0

            pb1.Maximum = trackTblOf.Rows.Count : pb1.Value = 0

            ' Scripts run in the row order of trackTblOf, and this loop has no cancel check, so
            ' once started it imports every table.
            For Each rowFile As DataRow In trackTblOf.Rows
                logString = rowFile.Item("fldtblname") : rtbWrite(logString, False, True, "actlog")
                importFile = dnlDir
                importFile = importFile & rowFile.Item("fldtblname") & ".sql"
                ' Each file is executed with ";" as the statement separator; an exception in one
                ' file jumps to the Catch and leaves earlier tables already imported.
                chkResult = talderexDbsTool.talderexExecuteSQLScript(importFile, False, ";") : logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next

            logString = "Insert Records to DB - Completed" : rtbWrite(logString, True, True, "actlog")

            Return True

        Catch ex As Exception
            ' The exception text goes to the activity log first so it is visible there even if
            ' talderexErrorHandler does not show it.
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same remote-prepare, download and execute pattern as dump_importRecords, but driven by file
    ''' names in the local selectprevious folder instead of a table list.
    ''' </summary>
    Public Function dump_importPreviousMissing(ByVal trackTblOf As DataTable) As Boolean

        Try

            'Download Files
            logString = "Import Missing From Remote" : rtbWrite(logString, True, True, "actlog")

            Dim importFile As String
            importFile = String.Empty
            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webPath", "", "")
            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "webSyncFilesFolder", "", "") & "/"

            importFile = importFile & _
                         talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "fileImportPreviousDump", "", "")
            importFile = importFile & "?"
            importFile = importFile & "fromdbname" & "=" & talderexGV.talderexDatabaseName("def", True, "") & "&"
            importFile = importFile & "clientid" & "=" & galreniaDictionary("clientName") & "&"
            ' Same trailing "&" trim as above; no syncdate is sent to this script, only database
            ' name and client.
            importFile = importFile.Remove(importFile.Length - 1)

            logString = importFile : rtbWrite(logString, True, True, "actlog")

            logString = "Prepare Files to Import - Missing" : rtbWrite(logString, True, True, "actlog")
            Dim rrTALDEREX As String = cPnl.isaisrunWebFile(importFile, "IPSYNC")
            ' This script has to answer "PreviousDumpCompleted", trimmed and ignoring case; any
            ' other reply is logged and aborts before downloading.
            If rrTALDEREX.Trim.ToLower <> "PreviousDumpCompleted".ToLower Then
                logString = " --> Failed -- " & rrTALDEREX : rtbWrite(logString, True, False, "actlog")
                Return False
            End If
            logString = " --> Done -- " & rrTALDEREX : rtbWrite(logString, True, False, "actlog")

            'Download Files
            logString = "Download of Prepared Files - Missing - Started" : rtbWrite(logString, True, True, "actlog")

            Dim dnlTALDEREX As String
            Dim dnlDir, dnlFile, dnlURL As String

            dnlTALDEREX = String.Empty
            ' dnlTALDEREX is the remote base URL of the importpreviousdump folder; each file name
            ' is appended to it in the loop.
            dnlTALDEREX = dnlTALDEREX & _
                     talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "WebPath", "", "")
            dnlTALDEREX = dnlTALDEREX & "clients/"
            dnlTALDEREX = dnlTALDEREX & galreniaDictionary("clientName") & "/"
            dnlTALDEREX = dnlTALDEREX & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "serverDownloadFolder", "", "") & "/"
            dnlTALDEREX = dnlTALDEREX & "importpreviousdump/"

            dnlDir = String.Empty
            ' dnlDir is the local importpreviousdump folder that dump_importRecords empties, so it
            ' normally holds only the files fetched here.
            dnlDir = dnlDir & _
                     talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            dnlDir = dnlDir & "ipdatasync/"
            dnlDir = dnlDir & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientDownloadFolder", "", "") & "/"
            dnlDir = dnlDir & "importpreviousdump/"

            dnlFile = String.Empty
            importFile = String.Empty

            Dim importDir As String = String.Empty
            Dim rootDir As String

            rootDir = String.Empty
            ' rootDir here is the local upload selectprevious folder, not the ipdatasync root used
            ' by the other method.
            rootDir = rootDir & _
                      talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            rootDir = rootDir & "ipdatasync/"
            rootDir = rootDir & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            rootDir = rootDir & "selectprevious" & "/"

            ' The file names found here decide what is downloaded; a missing folder throws into
            ' the Catch, and an empty folder downloads nothing yet still reaches the import step.
            Dim fileEntries As String() = Directory.GetFiles(rootDir)

            pb1.Maximum = fileEntries.Count : pb1.Value = 0

            For Each fPath In fileEntries

                If syncCancel() = True Then Return False

                Dim fName As String = Path.GetFileName(fPath)

                ' The bare file name is reused unchanged for the remote URL and the local target,
                ' so both sides must use identical names.
                dnlFile = dnlTALDEREX
                dnlFile = dnlFile & fName

                importFile = dnlDir
                importFile = importFile & fName

                logString = fName & ", " : rtbWrite(logString, False, False, "actlog")
                ' One failed download returns False and skips the whole import step, even for
                ' files already fetched.
                If (cPnl.isaisdownloadWebFile(dnlFile, importFile, "IPSYNC") = False) Then
                    logString = " --> Failed - " & dnlFile : rtbWrite(logString, True, False, "actlog")
                    Return False
                Else
                    logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                End If

                pb1.Value += 1

            Next

            logString = "Download of Prepared Files - Missing - Completed" : rtbWrite(logString, True, True, "actlog")

            'Insert Files into 
            logString = "Insert Records to DB - Missing - Started" : rtbWrite(logString, True, True, "actlog")

            Dim chkResult As Integer = 0

            ' Every file in dnlDir is executed, not only those downloaded in this call, so
            ' anything else left in that folder is imported too.
            Dim dumpEntries As String() = Directory.GetFiles(dnlDir)
            pb1.Maximum = dumpEntries.Count : pb1.Value = 0

            ' Files run in the order Directory.GetFiles returns them, with no cancel check; a
            ' script that throws stops the rest through the Catch.
            For Each dpPath In dumpEntries
                logString = dpPath : rtbWrite(logString, False, True, "actlog")
                chkResult = talderexDbsTool.talderexExecuteSQLScript(dpPath, False, ";") : logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next

            logString = "Insert Records to DB - Missing - Completed" : rtbWrite(logString, True, True, "actlog")

            Return True

        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False

        Finally

        End Try

    End Function

#End Region

End Class
