' Rebuilds the cst database schema: it creates the database if missing, drops and recreates the
' cst_00_test table, then calls CreateUpdateFlag, and any exception goes to the shared error
' handler.
Imports renriZa
Imports MySql.Data.MySqlClient
Imports galreniaADO


Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region " -- CST ----------------------------------------------------------------------------------- "
    Private Sub cst_structure()
        Try


            Dim db As String = talderexGV.talderexDatabaseName("cst")


            ra = Me("CREATE " & db & "", "CREATE DATABASE IF NOT EXISTS " & db & "")


            ' Dropping first makes the following CREATE TABLE IF NOT EXISTS build the current
            ' definition instead of keeping an existing table and its rows.
            ra = Me("DROP `cst_00_test`", "DROP TABLE IF EXISTS " & db & ".`cst_00_test`")

            ra = Me("CREATE `cst_00_test`", "CREATE TABLE IF NOT EXISTS " & db & ".`cst_00_test` ( " & _
            "`dautono` int(11) NOT NULL AUTO_INCREMENT, " & _
              "PRIMARY KEY (`dautono`) " & _
            ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            CreateUpdateFlag(db)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
#End Region


End Class
