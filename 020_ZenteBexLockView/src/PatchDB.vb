' Brings a lock-management database up to the current schema and checks what already exists, for
' both Access and SQL Server back ends, with the back end chosen through IsAccessDb.
' ApplyDbUpdates reads a stored "DbLevel" number and runs each numbered patch whose threshold is
' still above it, in ascending order. After each patch succeeds it saves the new level, so an
' interrupted run resumes at the next patch. The existence helpers probe the schema either with
' test queries or with ADO OpenSchema, and log and swallow their errors. CleanDb separately tidies
' log rows.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate.Helpers

Module PatchDb
   ''' <summary>
   ''' Access is probed by running a COUNT query, and any failure counts as "absent". Other back
   ''' ends are probed through the tables schema rowset, restricted by table name, where any row
   ''' means present. Unlike the other helpers, this uses the passed connection rather than the
   ''' module-level db.
   ''' </summary>
   Public Function TableExists(ByVal table As String, conn As ADOConnection) As Boolean
      Try
         If IsAccessDb Then
            Try
               Using adors As ADORecordset = conn.Execute($"SELECT COUNT(*) FROM {table}")
               End Using
               Return True
            Catch
            End Try
         Else
            Dim myCriteria = Array6(Empty6, Empty6, table)
            Using schemaRs As ADORecordset = conn.OpenSchema(ADOSchemaEnum.adSchemaTables, myCriteria)
               If schemaRs.RecordCount > 0 Then
                  Return True
               End If
            End Using
         End If
      Catch ex As Exception
         LogThisIDE(ex)
      End Try
      Return False
   End Function

   ''' <summary>
   ''' The probe succeeds only if the SELECT runs. Because a missing column or a missing table both
   ''' raise, either case is logged and gives False.
   ''' </summary>
   Public Function ColumnExists(ByVal column As String, table As String) As Boolean
      Try
         Using adors As ADORecordset = db.ExecuteQuery($"SELECT {column} FROM {table}")
            Return True
         End Using
      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return False
   End Function

   ''' <summary>
   ''' Reads the indexes schema rowset filtered to the table, whose fifth restriction is the table
   ''' name. It scans until the first row whose column name matches col ignoring case, so a column
   ''' in any named index counts.
   ''' </summary>
   Public Function ColumnIndexExists(ByVal col As String, table As String) As Boolean
      Dim columnIndexExistsRet = False

      Try
         Dim Criteria = Array6(Empty6, Empty6, Empty6, Empty6, table)
         Dim adors As ADORecordset

         adors = db.OpenSchema(ADOSchemaEnum.adSchemaIndexes, Criteria)

         ' The loop ends as soon as a match is found, so the rest of the rowset is not walked.
         Do Until adors.EOF Or columnIndexExistsRet

            If IsNull6(adors.Fields("INDEX_NAME").Value) = False Then ' if index_Name is null then IsNull is true

               If UCase(adors.Fields("COLUMN_NAME").Value) = UCase(col) Then
                  columnIndexExistsRet = True
               End If
            End If

            adors.MoveNext()
         Loop

         adors.Close()

      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return columnIndexExistsRet
   End Function

   Public Function ColumnDefaultExists(ByVal col As String, table As String) As Boolean
      If IsAccessDb Then
         Return ColumnDefaultExistsAccess(col, table)
      Else
         Return ColumnDefaultExistsSql(col, table)
      End If
   End Function

   ''' <summary>
   ''' Opens a second connection through DAO to the .mdb named after db.DefaultDatabase, using the
   ''' password from GetPassword. It reads the field's DefaultValue. A missing table or field
   ''' raises, which leaves cdefault empty and returns False.
   ''' </summary>
   Public Function ColumnDefaultExistsAccess(ByVal col As String, table As String) As Boolean
      Dim cdefault As String = ""

      Try
         Dim tmpdb As dao.Database

         tmpdb = VisualBasic6_Support.dao_DBEngine_DefInstance.OpenDatabase(db.DefaultDatabase & ".mdb", False, False, "MS Access;PWD=" & GetPassword())

         Try
            cdefault = tmpdb.TableDefs(table).Fields(col).DefaultValue
         Finally
            tmpdb.Close()
         End Try

      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return cdefault <> ""
   End Function

   ''' <summary>
   ''' Filters the columns schema rowset to one table and column and reads only the first row. No
   ''' row, or a null COLUMN_HASDEFAULT, falls through to False.
   ''' </summary>
   Public Function ColumnDefaultExistsSql(ByVal col As String, table As String) As Boolean
      Try
         Dim Criteria = Array6(Empty6, Empty6, table, col)
         Dim adors As ADORecordset

         adors = db.OpenSchema(ADOSchemaEnum.adSchemaColumns, Criteria)

         Try
            If Not adors.EOF Then
               If Not IsNull6(adors.Fields("COLUMN_HASDEFAULT").Value) Then
                  ' Assigning to the function name and then exiting returns this value; the
                  ' Finally still closes the recordset.
                  ColumnDefaultExistsSql = CBool(adors.Fields("COLUMN_HASDEFAULT").Value)
                  Exit Function
               End If
            End If
         Finally
            adors.Close()
         End Try
      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return False
   End Function

   ''' <summary>
   ''' Only the column's default constraint is dropped, found through sys.default_constraints.
   ''' Doubling single quotes keeps the names valid inside the T-SQL string literals. Errors are not
   ''' caught here, so they reach the calling patch.
   ''' </summary>
   Sub DropAllConstraintsForAColumn(table As String, column As String)
      Dim sql = $"
            DECLARE @tableName VARCHAR(MAX) = '{Replace(table, "'", "''")}';
            DECLARE @columnName VARCHAR(MAX) = '{Replace(column, "'", "''")}';
            DECLARE @ConstraintName nvarchar(200);
            SELECT @ConstraintName = Name
            FROM SYS.DEFAULT_CONSTRAINTS
            WHERE PARENT_OBJECT_ID = OBJECT_ID(@tableName)
            AND PARENT_COLUMN_ID = (
                SELECT column_id FROM sys.columns
                WHERE NAME = @columnName AND object_id = OBJECT_ID(@tableName));
            IF @ConstraintName IS NOT NULL
                EXEC('ALTER TABLE '+@tableName+' DROP CONSTRAINT ' + @ConstraintName);"

      db.ExecuteSqlNonQuery(sql)
   End Sub

   ''' <summary>
   ''' On SQL Server the unique clustered constraint covering eventID must be dropped before the
   ''' column's type can change, and it is then rebuilt on the same three columns. Access needs
   ''' nothing, so it just reports success.
   ''' </summary>
   Private Function DoLsLogOverflowFix() As Boolean
      Try
         If Not IsAccessDb Then
            db.ExecuteSqlNonQuery("ALTER TABLE lsLog DROP CONSTRAINT IX_lsLog")
            db.ExecuteSqlNonQuery("ALTER TABLE lsLog ALTER COLUMN eventID float NOT NULL")
            db.ExecuteSqlNonQuery("ALTER TABLE lsLog ADD CONSTRAINT IX_lsLog UNIQUE CLUSTERED (lockSN ASC, changeSeed ASC, eventID ASC)")
         End If

         Return True
      Catch ex As Exception
         LogThisIDE(ex)
         Return False
      End Try
   End Function

   Private Function DropELA_PK() As Boolean
      Try
         If IsAccessDb Then
            ' On Access, if the constraint named PrimaryKey is absent, this raises and is logged,
            ' and the patch returns False.
            db.ExecuteSqlNonQuery("ALTER TABLE EntryLogArchive DROP CONSTRAINT PrimaryKey")
         Else
            ' The IF EXISTS guard makes the SQL Server drop harmless when the key is already gone.
            Dim sql As String = "
                IF EXISTS (SELECT *
                  FROM sys.objects
                   WHERE object_id = OBJECT_ID(N'dbo.PK_EntryLogArchive')
                   AND parent_object_id = OBJECT_ID(N'dbo.EntryLogArchive')
                )
                ALTER TABLE EntryLogArchive DROP CONSTRAINT PK_EntryLogArchive"
            db.ExecuteSqlNonQuery(sql)
         End If

         Return True
      Catch ex As Exception
         LogThisIDE(ex)
         Return False
      End Try
   End Function

   Private Function DoUpdate551() As Boolean
      Try
         If IsAccessDb Then
            ' SlotNum is rebuilt as LONG by moving it through tmpSlot. For example, a row holding
            ' 9999 becomes tmpSlot 99999, then SlotNum 99999. Every other value is copied back
            ' unchanged. tmpSlot is dropped only after the copy back.
            db.ExecuteSqlNonQuery("ALTER TABLE AccessRights ADD COLUMN tmpSlot LONG")
            db.ExecuteSqlNonQuery("UPDATE AccessRights SET tmpSlot = SlotNum")
            db.ExecuteSqlNonQuery("UPDATE AccessRights SET tmpSlot = 99999 WHERE tmpSlot = 9999")
            db.ExecuteSqlNonQuery("ALTER TABLE AccessRights DROP COLUMN SlotNum")
            db.ExecuteSqlNonQuery("ALTER TABLE AccessRights ADD COLUMN SlotNum LONG")
            db.ExecuteSqlNonQuery("UPDATE AccessRights SET SlotNum = tmpSlot")
            db.ExecuteSqlNonQuery("ALTER TABLE AccessRights DROP COLUMN tmpSlot")
         Else
            db.ExecuteSqlNonQuery("ALTER TABLE Recipients ALTER COLUMN NotifyOf VARCHAR(20)")
            ' Adding LockName only when it is absent lets the patch be rerun. The backfill copies
            ' each lock's name by LockSN and fills only rows that are still null.
            If Not ColumnExists("LockName", "DrugLogs") Then
               db.ExecuteSqlNonQuery("ALTER TABLE DrugLogs ADD LockName NVARCHAR(50)")
               db.ExecuteSqlNonQuery("UPDATE dl SET dl.LockName = l.LockName FROM DrugLogs AS dl INNER JOIN Locks AS l ON dl.LockSN = l.LockSN WHERE dl.LockName Is NULL")
            End If
         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try
      Return False
   End Function

   Private Function DoUpdate554() As Boolean
      Try
         If Not IsAccessDb Then
            ' The COUNT check keeps reruns from inserting a second 7472 row. The VALUES list
            ' depends on Fates having exactly these four columns in this order.
            db.ExecuteSqlNonQuery("DELETE FROM Fates WHERE Code = '6469'")
            If GetSqlScalar("SELECT COUNT(*) FROM Fates WHERE Code = '7472'") = 0 Then
               db.ExecuteSqlNonQuery("INSERT INTO Fates VALUES ('7472','Transfer',1,0)")
            End If

         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return False
   End Function

   Private Function DoUpdate555() As Boolean
      Try
         If IsAccessDb Then
            'no action required
         Else
            ' The old foreign key may not exist, so a failed drop is logged without aborting the
            ' patch.
            Try
               db.ExecuteSqlNonQuery("ALTER TABLE Drugs DROP CONSTRAINT FK_Containers_Drugs")
            Catch ex As Exception
               LogThisIDE(ex)
            End Try

            ' With ON DELETE SET NULL, deleting a Containers row clears Drugs.ContainerID instead
            ' of blocking the delete. WITH CHECK validates existing rows, so orphaned ContainerIDs
            ' make this fail and the patch return False.
            db.ExecuteSqlNonQuery("ALTER TABLE Drugs WITH CHECK ADD CONSTRAINT FK_Containers_Drugs FOREIGN KEY(ContainerID) REFERENCES Containers (ID) ON DELETE SET NULL")
            db.ExecuteSqlNonQuery("ALTER TABLE Drugs CHECK CONSTRAINT FK_Containers_Drugs")
         End If

         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return False
   End Function

   Private Function DoUpdate561() As Boolean
      Try
         If Not IsAccessDb Then
            db.ExecuteSqlNonQuery("ALTER TABLE ServiceProviders ALTER COLUMN LoginPW VARCHAR(255)")
         End If

         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try

      Return False
   End Function

   Private Function DoUpdate562() As Boolean
      Try
         If IsAccessDb Then
            ' Access stores True as -1, and the remap runs 0 to 1 before -1 to 0. So supervisors
            ' (-1) end with Acl 0 and others (0) end with Acl 1. Reversing the two updates would
            ' turn every row into 1.
            db.ExecuteSqlNonQuery("ALTER TABLE InterfaceUsers ADD COLUMN Acl INT NOT NULL")
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = Supervisor")
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = 1 WHERE Acl = 0")
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = 0 WHERE Acl = -1")
            db.ExecuteSqlNonQuery("ALTER TABLE InterfaceUsers DROP Supervisor")
         Else
            ' The default constraint on Supervisor must go first, because SQL Server refuses to
            ' change the type of a column bound to a default.
            DropAllConstraintsForAColumn("InterfaceUsers", "Supervisor")
            db.ExecuteSqlNonQuery("ALTER TABLE InterfaceUsers ALTER COLUMN Supervisor INT NOT NULL")
            db.ExecuteSqlNonQuery("EXEC sp_rename 'InterfaceUsers.Supervisor', 'Acl', 'COLUMN'")
            ' Swaps 0 and 1, using -1 as a temporary value. For example, a supervisor's 1 becomes
            ' 0, and a 0 passes through -1 to end as 1. This matches the Access mapping.
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = -1 WHERE Acl = 0")
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = 0 WHERE Acl = 1")
            db.ExecuteSqlNonQuery("UPDATE InterfaceUsers SET Acl = 1 WHERE Acl = -1")
         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try
      Return False
   End Function

   Private Function DoUpdate566() As Boolean
      Try
         If Not IsAccessDb Then
            ' The table is created only if no user table of that name exists.
            Dim sql As String = "
                IF  NOT EXISTS (SELECT * FROM sys.objects
                WHERE object_id = OBJECT_ID(N'[dbo].[DrugWastes]') AND type in (N'U'))

                BEGIN
                    CREATE TABLE [DrugWastes](
                        [ID] [Int] IDENTITY(1, 1) Not NULL,
	                    [TagNumber] [nvarchar](50) NULL,
                        [Details] [nvarchar](max) NULL,
                        [ModifyBy] [nvarchar](50) NULL,
                        [ModifyDate] [DateTime] Not NULL,
                        [AddBy] [nvarchar](50) NULL,
                        [AddDate] [DateTime] Not NULL DEFAULT (getdate()),
	                    [Deleted] [bit] NOT NULL DEFAULT ((0)),
                     Constraint [PK_DrugWaste] PRIMARY KEY NONCLUSTERED
                    (
	                    [ID] ASC
                    ) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]
                    ) ON [PRIMARY]
                END"
            db.ExecuteSqlNonQuery(sql)

            ' The foreign key on TagNumber needs Drugs.TagNumber to be a primary key or unique.
            ' These three statements run regardless of whether the table was just created.
            Dim sql1 As String = "ALTER TABLE [DrugWastes] WITH CHECK ADD CONSTRAINT [FK_Drugs_DrugWastes] FOREIGN KEY([TagNumber]) REFERENCES [Drugs] ([TagNumber])"
            db.ExecuteSqlNonQuery(sql1)

            Dim sql2 As String = "ALTER TABLE [Locks] DROP CONSTRAINT [DF_Locks_Latch2Mode]"
            db.ExecuteSqlNonQuery(sql2)

            Dim sql3 As String = "ALTER TABLE [Locks] ALTER COLUMN [LatchConfig] SMALLINT NULL"
            db.ExecuteSqlNonQuery(sql3)
         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try
      Return False
   End Function

   Private Function DoUpdate567() As Boolean
      Try
         If Not IsAccessDb Then
            ' The old foreign key must be dropped before lsLocks' primary key, because SQL Server
            ' will not drop a key that is still referenced. The new composite foreign key targets
            ' the UQ_LockSN_RecordType unique constraint added just before it.
            Dim sql As String = "
ALTER TABLE dbo.Locks DROP CONSTRAINT [FK_dbo.Locks_dbo.lsLocks_LockSN];
ALTER TABLE dbo.lsLocks DROP CONSTRAINT [PK_dbo.lsLocks];

ALTER TABLE dbo.Locks ADD RecordType SMALLINT DEFAULT 1;
ALTER TABLE dbo.lsLocks ADD CONSTRAINT UQ_LockSN_RecordType UNIQUE (LockSN, RecordType);

ALTER TABLE dbo.Locks ADD CONSTRAINT FK_Locks_lsLocks FOREIGN KEY (LockSN, RecordType) REFERENCES dbo.lsLocks(LockSN, RecordType);"
            db.ExecuteSqlNonQuery(sql)
         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
      End Try
      Return False
   End Function

   ''' <summary>
   ''' Every threshold is compared with the level read once at the start. For example, a stored 551
   ''' skips the first three patches, runs 554 through 566, and ends with DbLevel 566. Each success
   ''' is saved before the next patch, and the first failure returns False at once.
   ''' </summary>
   Public Function ApplyDbUpdates() As Boolean
      Try
         Application.UseWaitCursor = True
         Dim dbLevel As Int16 = SettingsHelper.DbGet("DbLevel", "500")
         ' A timeout of 0 lets long ALTER statements run without an ADO timeout.
         db.CommandTimeout = 0

         If dbLevel < 501 Then
            If DoLsLogOverflowFix() Then

               SettingsHelper.DbSet("DbLevel", "501")
            Else
               Return False
            End If
         End If
         If dbLevel < 502 Then
            If DropELA_PK() Then

               SettingsHelper.DbSet("DbLevel", "502")
            Else
               Return False
            End If
         End If

         '5.5.1 update
         If dbLevel < 551 Then
            If DoUpdate551() Then
               SettingsHelper.DbSet("DbLevel", "551")
            Else
               Return False
            End If
         End If

         '5.5.4 update
         If dbLevel <= 554 Then
            If DoUpdate554() Then
               SettingsHelper.DbSet("DbLevel", "554")
            Else
               Return False
            End If
         End If
         '5.5.5 update
         If dbLevel < 555 Then
            If DoUpdate555() Then
               SettingsHelper.DbSet("DbLevel", "555")
            Else
               Return False
            End If
         End If

         '5.6.1 update
         If dbLevel < 561 Then
            If DoUpdate561() Then
               SettingsHelper.DbSet("DbLevel", "561")
            Else
               Return False
            End If
         End If

         '5.6.2 update
         If dbLevel < 562 Then
            If DoUpdate562() Then
               SettingsHelper.DbSet("DbLevel", "562")
            Else
               Return False
            End If
         End If
         '5.6.6 update
         If dbLevel < 566 Then
            If DoUpdate566() Then
               SettingsHelper.DbSet("DbLevel", "566")
            Else
               Return False
            End If
         End If
         Return True
      Catch ex As Exception
         LogThisIDE(ex)
         Return False
      Finally
         Application.UseWaitCursor = False
         db.CommandTimeout = 60
      End Try
   End Function

   Public Sub CleanDb()
      If Not IsAccessDb Then
         'move the the events with bad time stamps to event target date
         Dim sql = "UPDATE lslog set eventtarget = eventwhen, eventwhen = GETDATE() WHERE (LockSN LIKE 'ERR%' OR LockSN LIKE 'BAK%') AND (eventwhen < dateadd(year,-15,GETDATE()) OR eventwhen > dateadd(day,2 ,GETDATE()))"
         db.ExecuteSqlNonQuery(sql)
         ' BAK rows are kept for 14 days and ERR rows for 365 days; other LockSN values are
         ' untouched.
         sql = "DELETE FROM lsLog WHERE (LockSN LIKE 'BAK%' AND eventWhen < dateadd(day,-14 ,GETDATE())) OR (LockSN LIKE 'ERR%' AND eventwhen < dateadd(day,-365 ,GETDATE()))"
         db.ExecuteSqlNonQuery(sql)
      End If
   End Sub


End Module
