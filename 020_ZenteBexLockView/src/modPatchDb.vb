' Checks the database schema and applies numbered upgrade steps to a database that is either
' Access or SQL Server, as bIsAccessDb says. PatchDB reads the stored DbLevel, runs each later
' step in ascending order and saves the new level after each success, so a failed step stops the
' run and the next run resumes there. The existence checks either run a probe query and treat
' failure as absence, or read ADO schema rowsets. All of them use the module-level connection db
' except TableExists, which takes its own. CleanDb is separate lsLog upkeep that runs on SQL
' Server only.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VB6Library.VB6VariantMethods
Imports DorteTia.LightODBC
Imports System.Runtime.CompilerServices

Module modPatchDb

    Public Function TableExists(sTableName As String, dbConn As ADOConnection) As Boolean
        ' generic function to determine if passed table exists or not
        Dim bReturnValue As Boolean = False
        Dim rst As ADORecordset
        Try

            ' On Access the table is probed with COUNT(*), and any exception means the table is
            ' missing; both branches return, so the schema lookup below runs only for SQL Server.
            If bIsAccessDb Then
                Try

                    ' Only the success of the query matters here; the count itself is never read.
                    Using rstCount = dbConn.Execute(String.Format("SELECT COUNT(*) FROM {0}", sTableName))

                    End Using
                    bReturnValue = True
                    Return bReturnValue
                Catch ex As Exception
                    bReturnValue = False
                    Return bReturnValue
                End Try
            End If

            ' Restrictions follow the OLE DB order catalog, schema, table name, and empty entries
            ' leave catalog and schema unrestricted.
            Dim oRestr As Object = Array6(Empty6, Empty6, sTableName)
            rst = dbConn.OpenSchema(ADOSchemaEnum.adSchemaTables, oRestr)
            ' Any matching row counts as the table existing; if a later call throws, the catch
            ' returns whatever bReturnValue held at that point.
            If rst.RecordCount > 0 Then bReturnValue = True
            rst.Close()
            Return bReturnValue
        Catch ex As Exception
            LogThisIDE("Unexpected error in TableExists on Tablename: " & sTableName & "-->" & vbCrLf & ex.ToString, "DbUpdate", True)
            Return bReturnValue
        End Try

    End Function

    Public Function ColumnExists(sColumn As String, sTable As String) As Boolean
        'General (adequate) check to see whether a recently added column already exists in a passed table.
        'Attempts creation of a simple query that includes the new column;if successful, it already exists.
        Try
            Dim qrySql As String
            qrySql = String.Format("SELECT {0} FROM {1}", sColumn, sTable)
            ' Returning inside Using still disposes the recordset; a failed query for a missing
            ' column or table goes to the catch.
            Using rst As ADORecordset = db.ExecuteQuery(qrySql)
                Return True
            End Using
        Catch ex As Exception
            ' Every column that is not found is logged, so ordinary False results also produce log
            ' entries.
            LogThisIDE(String.Format("FUNCTION ColumnExists has determined {0} does NOT exist in Table {1}", sColumn, sTable), , True)
            Return False
        End Try
    End Function

    Public Function ColumnIndexExists(sColumn As String, sTable As String) As Boolean
        'Call this function to 'select' directly from the schema
        'Edited 5/13/2014 to single out a report table index for INDEXES
        On Error GoTo err_
        Dim vRestr As Object, rsTrack As ADORecordset, bRet As Boolean
        ' The fifth adSchemaIndexes restriction is TABLE_NAME, so rows cover all indexes of
        ' sTable.
        vRestr = Array6(Empty6, Empty6, Empty6, Empty6, sTable)
        bRet = False
        rsTrack = db.OpenSchema(ADOSchemaEnum.adSchemaIndexes, vRestr)
        ' Stops at EOF or at the first indexed row whose column matches without regard to case,
        ' e.g. sColumn "locksn" against COLUMN_NAME "LockSN".
        Do While Not (rsTrack.EOF Or bRet)
            If Not IsNull6(rsTrack.Fields("INDEX_NAME").Value) Then
                If UCase(rsTrack.Fields("COLUMN_NAME").Value) = UCase(sColumn) Then
                    bRet = True
                End If
            End If
            rsTrack.MoveNext()
        Loop
        ColumnIndexExists = bRet
        rsTrack.Close()
        rsTrack = Nothing
        Exit Function
' After logging, the function returns its default False.
err_:
        LogThisIDE("Error in ColumnIndexExists: " & Err().Number & " " & Err().Description, "DbUpdate", True)
    End Function

    Public Function ColumnDefaultExists(sColumn As String, sTable As String) As Boolean
        ' Employs method to see if help text is already 'defined' in db; returned bool value tells us if we need to add the
        ' description to the SQL object.
        'edited on 1/29/2015 to attempt to identify Access's problem with writing a NEW
        'version of SyscLock.MDB to \public\lib folder
        ' based on current testing, we believe that the table definition schema does NOT contain the value for ALL default values.
        Select Case bIsAccessDb
            Case True
                ColumnDefaultExists = ColumnDefaultExistsAccess(sColumn, sTable)
            Case Else
                ColumnDefaultExists = ColumnDefaultExistsSQL(sColumn, sTable)
        End Select

    End Function

    Public Function ColumnDefaultExistsAccess(sColumn As String, sTable As String) As Boolean
        On Error GoTo err_
        Dim newdb As dao.Database
        ' Opens a second DAO connection to the file named by db.DefaultDatabase plus ".mdb",
        ' neither exclusive nor read-only, using the stored password.
        newdb = VisualBasic6_Support.dao_DBEngine_DefInstance.OpenDatabase(db.DefaultDatabase & ".mdb", False, False, "MS Access;PWD=" & Get_Password())
        ' An empty DefaultValue means no default; a missing table or column raises and ends in
        ' err_, which returns False.
        If CStr(newdb.TableDefs(sTable).Fields(sColumn).DefaultValue) = "" Then
            ColumnDefaultExistsAccess = False
        Else
            ColumnDefaultExistsAccess = True
        End If
        newdb.Close()

        Exit Function
err_:
        LogThisIDE("Error in ColumnDefaultExistsAccess: " & Err().Number & " " & Err().Description, "DbUpdate", True)
        If newdb IsNot Nothing Then newdb.Close()
    End Function

    Public Function ColumnDefaultExistsSQL(sColumn As String, sTable As String) As Boolean
        On Error GoTo err_
        Dim col As Object, rsTemp As ADORecordset, bRet As Boolean
        ' For adSchemaColumns the restrictions are catalog, schema, table and column, so at most
        ' the one named column is returned.
        col = Array6(Empty6, Empty6, sTable, sColumn)
        bRet = False
        rsTemp = db.OpenSchema(ADOSchemaEnum.adSchemaColumns, col)
        If rsTemp.EOF = False Then
            ' Only the first row is read, and a null COLUMN_HASDEFAULT leaves the result False.
            If Not IsNull6(rsTemp.Fields("COLUMN_HASDEFAULT").Value) Then
                bRet = rsTemp.Fields("COLUMN_HASDEFAULT").Value
            End If
        End If
        ColumnDefaultExistsSQL = bRet
        rsTemp.Close()
        rsTemp = Nothing
        Exit Function
err_:
        LogThisIDE("Error in ColumnDefaultExistsSQL: " & Err().Number & " " & Err().Description, "DbUpdate", True)
    End Function

    Private Function DoLsLogOverflowFix() As Boolean
        Try
            If Not bIsAccessDb Then
                ' The unique constraint on eventID is dropped before the column type changes and
                ' is then rebuilt on the same three columns. On Access nothing runs, but True is
                ' still returned so the level advances.
                ExecuteSqlNonQuery(db, "ALTER TABLE lsLog DROP CONSTRAINT IX_lsLog")
                ExecuteSqlNonQuery(db, "ALTER TABLE lsLog ALTER COLUMN eventID float NOT NULL")
                ExecuteSqlNonQuery(db, "ALTER TABLE lsLog ADD CONSTRAINT IX_lsLog UNIQUE CLUSTERED (lockSN ASC, changeSeed ASC, eventID ASC)")
            End If

            Return True
        Catch ex As Exception
            LogThisIDE("Error in DoLsLogOverflowFix: " & ex.ToString, "DbUpdate", True)
            Return False
        End Try
    End Function

    Private Function DropELA_PK() As Boolean
        Try
            If bIsAccessDb Then
                ' The primary key constraint has a different name on each engine.
                ExecuteSqlNonQuery(db, "ALTER TABLE EntryLogArchive DROP CONSTRAINT PrimaryKey")
            Else
                ExecuteSqlNonQuery(db, "ALTER TABLE EntryLogArchive DROP CONSTRAINT PK_EntryLogArchive")
            End If
            Return True
        Catch ex As Exception
            LogThisIDE("Error in DropELA_PK: " & ex.ToString, "DbUpdate", True)
            Return False
        End Try
    End Function

    Private Function DoUpdate551() As Boolean
        Try
            If bIsAccessDb Then
                ' SlotNum is rebuilt as LONG through tmpSlot: copy values, map 9999 to 99999, drop
                ' and re-add SlotNum, copy back, drop tmpSlot. A slot of 9999 ends up as 99999.
                ExecuteSqlNonQuery(db, "ALTER TABLE AccessRights ADD COLUMN tmpSlot LONG")
                ExecuteSqlNonQuery(db, "UPDATE AccessRights SET tmpSlot = SlotNum")
                ExecuteSqlNonQuery(db, "UPDATE AccessRights SET tmpSlot = 99999 WHERE tmpSlot = 9999")
                ExecuteSqlNonQuery(db, "ALTER TABLE AccessRights DROP COLUMN SlotNum")
                ExecuteSqlNonQuery(db, "ALTER TABLE AccessRights ADD COLUMN SlotNum LONG")
                ExecuteSqlNonQuery(db, "UPDATE AccessRights SET SlotNum = tmpSlot")
                ExecuteSqlNonQuery(db, "ALTER TABLE AccessRights DROP COLUMN tmpSlot")
            Else
                ExecuteSqlNonQuery(db, "ALTER TABLE Recipients ALTER COLUMN NotifyOf VARCHAR(20)")
                If Not ColumnExists("LockName", "DrugLogs") Then 'allow this to run more than once without error
                    ExecuteSqlNonQuery(db, "ALTER TABLE DrugLogs ADD LockName NVARCHAR(50)")
                    ' Fills LockName only where it is still null, taking it from the Locks row
                    ' with the same LockSN.
                    ExecuteSqlNonQuery(db, "UPDATE dl SET dl.LockName = l.LockName FROM DrugLogs AS dl INNER JOIN Locks AS l ON dl.LockSN = l.LockSN WHERE dl.LockName Is NULL")
                End If
            End If
            Return True
        Catch ex As Exception
            LogThisIDE("Error in DoUpdate551(): " & ex.ToString)
            Return False
        End Try
    End Function

    Private Function DoUpdate554() As Boolean
        Try
            If Not bIsAccessDb Then
                ExecuteSqlNonQuery(db, "DELETE FROM Fates WHERE Code = '6469'")
                ' The delete and this count-guarded insert can both run again without duplicates,
                ' which matters because PatchDB reruns this step while the level is 554.
                If GetSqlScalar("SELECT COUNT(*) FROM Fates WHERE Code = '7472'") = 0 Then
                    ExecuteSqlNonQuery(db, "INSERT INTO Fates VALUES ('7472','Transfer',1,0)")
                End If
            End If
            Return True
        Catch ex As Exception
            LogThisIDE("Error in DoUpdate554: " & ex.ToString, "DbUpdate", True)
            Return False
        End Try
    End Function

    Private Function DoUpdate555() As Boolean
        'Drug label changes
        Try
            If Not bIsAccessDb Then
                'Need to drop and recreate the Drugs to Containers link...Create with no check will avoid NULL errors
                Try
                    ' A missing constraint is only logged here, so the re-create below still runs.
                    ExecuteSqlNonQuery(db, "ALTER TABLE Drugs DROP CONSTRAINT FK_Containers_Drugs")
                Catch tmpErr As Exception
                    LogThisIDE("Could not DROP CONSTRAINT FK_Containers_Drugs...", , True)
                End Try
                ' WITH NOCHECK skips existing rows, so a ContainerID that is not in Containers does
                ' not make this fail. Deleting a container later sets its ContainerID to NULL.
                ExecuteSqlNonQuery(db, "ALTER TABLE Drugs WITH NOCHECK ADD CONSTRAINT FK_Containers_Drugs FOREIGN KEY(ContainerID) REFERENCES Containers (ID) ON DELETE SET NULL")
                ' Turns the constraint on for later inserts and updates; rows skipped by NOCHECK
                ' stay unverified.
                ExecuteSqlNonQuery(db, "ALTER TABLE Drugs CHECK CONSTRAINT FK_Containers_Drugs")
            End If
            Return True
        Catch ex As Exception
            LogThisIDE("Error in DoUpdate555: " & ex.ToString, "DbUpdate", True)
            Return False
        End Try
    End Function

    Public Function PatchDB() As Boolean

        Try
            Application.UseWaitCursor = True
            ' A database without the key gets level 500, so every step runs.
            Dim dbLevel As Short = GetDbKeyValue("DbLevel", "500")

            ' Zero removes the command timeout during long ALTER statements; Finally sets it back
            ' to 60.
            db.CommandTimeout = 0

            ' Each step saves its own level before the next one runs. A database at 502 skips the
            ' first two steps, runs 551, 554 and 555, and ends at 555.
            If dbLevel < 501 Then
                If DoLsLogOverflowFix() Then
                    SetDbKeyValue("DbLevel", "501")
                Else
                    Return False
                End If
            End If
            If dbLevel < 502 Then
                If DropELA_PK() Then
                    SetDbKeyValue("DbLevel", "502")
                Else
                    Return False
                End If
            End If

            If dbLevel < 551 Then
                If DoUpdate551() Then
                    SetDbKeyValue("DbLevel", "551")
                Else
                    Return False
                End If
            End If
            ' Because of <=, a database saved at 554 runs this step again before moving on to 555;
            ' at 555 no step runs.
            If dbLevel <= 554 Then
                If DoUpdate554() Then
                    SetDbKeyValue("DbLevel", "554")
                Else
                    Return False
                End If
            End If
            If dbLevel < 555 Then
                If DoUpdate555() Then
                    SetDbKeyValue("DbLevel", "555")
                Else
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            LogThisIDE("Error in PatchDb: " & ex.ToString)
            Return False
        Finally
            Application.UseWaitCursor = False
            db.CommandTimeout = 60
        End Try

    End Function

    Public Sub CleanDb()
        Dim qrySql As String
        ' Access databases are left untouched.
        If bIsAccessDb Then
            Return
        Else
            ' ERR and BAK rows dated more than 15 years ago or more than 2 days ahead keep their
            ' old time in eventtarget, and eventwhen is set to now. The delete below then treats
            ' them as new, so they survive at least 14 days for BAK or a year for ERR.
            qrySql = "UPDATE lslog set eventtarget = eventwhen, eventwhen = GETDATE() WHERE (LockSN LIKE 'ERR%' OR LockSN LIKE 'BAK%') AND (eventwhen < dateadd(year,-15,GETDATE()) OR eventwhen > dateadd(day,2 ,GETDATE()))"
            ExecuteSqlNonQuery(db, qrySql)
            ' Removes BAK rows older than 14 days and ERR rows older than 365 days; other rows are
            ' kept.
            qrySql = "DELETE FROM lsLog WHERE (LockSN LIKE 'BAK%' AND eventWhen < dateadd(day,-14 ,GETDATE())) OR (LockSN LIKE 'ERR%' AND eventwhen < dateadd(day,-365 ,GETDATE()))"
            ExecuteSqlNonQuery(db, qrySql)
        End If

    End Sub
End Module
