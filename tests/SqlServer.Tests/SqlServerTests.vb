' Tests of the SQL Server stand-in (stubs/SqlServer): Mono's SqlClient and the ODBC driver
' "SQL Server" (FreeTDS) against MariaDB, with T-SQL taken from the program's parts.
' MariaDB must run with the login that stubs/SqlServer/setup.sh makes (SQLSERVER_TEST_USER /
' SQLSERVER_TEST_PASSWORD, default lockview/lockview).
Public Class SqlServerFixture
    Implements IDisposable

    Public ReadOnly ConnectionString As String
    Public ReadOnly User As String = If(Environment.GetEnvironmentVariable("SQLSERVER_TEST_USER"), "lockview")
    Public ReadOnly Password As String = If(Environment.GetEnvironmentVariable("SQLSERVER_TEST_PASSWORD"), "lockview")
    Public Const Dsn As String = "LockView5-Tests"

    Public Sub New()
        Dim port = SqlServerStandIn.Program.Start(0)
        Dim server = $"Server=127.0.0.1,{port};UID={User};PWD={Password}"
        Using c As New SqlConnection(server)
            c.Open()
            Run(c, "DROP DATABASE IF EXISTS SqlServerTests")
            Run(c, "CREATE DATABASE SqlServerTests")
        End Using
        ConnectionString = server & ";Database=SqlServerTests"
        ' A user DSN for this run's port, as setup.sh writes the system one.
        Dim ini = Path.Combine(Path.GetTempPath(), "sqlserver-tests-odbc.ini")
        File.WriteAllText(ini, $"[{Dsn}]{vbLf}Driver=SQL Server{vbLf}Server=127.0.0.1{vbLf}Port={port}{vbLf}Database=SqlServerTests{vbLf}TDS_Version=7.4{vbLf}")
        Environment.SetEnvironmentVariable("ODBCINI", ini)
    End Sub

    Public Shared Function Run(c As SqlConnection, sql As String, Optional tx As SqlTransaction = Nothing) As Integer
        Using cmd As New SqlCommand(sql, c, tx)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Shared Function Scalar(c As SqlConnection, sql As String) As Object
        Using cmd As New SqlCommand(sql, c)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Open() As SqlConnection
        Dim c As New SqlConnection(ConnectionString)
        c.Open()
        Return c
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class SqlServerTests
    Implements IClassFixture(Of SqlServerFixture)

    Private ReadOnly fx As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub ParameterizedCommandRoundTrips()
        Using c = fx.Open()
            SqlServerFixture.Run(c, "CREATE TABLE [dbo].[RoundTrip] ([ID] [int] IDENTITY(1,1) NOT NULL, [Name] [nvarchar](50) NULL, [Note] [nvarchar](max) NULL, " &
                "[Amount] [decimal](10, 2) NULL, [Seen] [datetime] NULL, [Active] [bit] NOT NULL, [Data] [image] NULL, CONSTRAINT [PK_RoundTrip] PRIMARY KEY ([ID]))")
            Dim note = New String("n"c, 5000)
            Dim seen = New DateTime(2021, 5, 6, 7, 8, 9)
            Using ins As New SqlCommand("INSERT INTO RoundTrip (Name, Note, Amount, Seen, Active, Data) VALUES (@name, @note, @amount, @seen, @active, @data)", c)
                ins.Parameters.AddWithValue("@name", "Front door")
                ins.Parameters.AddWithValue("@note", note)
                ins.Parameters.AddWithValue("@amount", 12.34D)
                ins.Parameters.AddWithValue("@seen", seen)
                ins.Parameters.AddWithValue("@active", True)
                ins.Parameters.Add("@data", SqlDbType.Image).Value = New Byte() {1, 2, 3}
                Assert.Equal(1, ins.ExecuteNonQuery())
            End Using
            Dim id = CInt(SqlServerFixture.Scalar(c, "SELECT @@IDENTITY"))
            Using sel As New SqlCommand("SELECT Name, Note, Amount, Seen, Active, Data FROM RoundTrip WHERE ID = @id", c)
                sel.Parameters.AddWithValue("@id", id)
                Using r = sel.ExecuteReader()
                    Assert.True(r.Read())
                    Assert.Equal("Front door", r.GetString(0))
                    Assert.Equal(note, r.GetString(1))
                    Assert.Equal(12.34D, r.GetDecimal(2))
                    Assert.Equal(seen, r.GetDateTime(3))
                    Assert.True(r.GetBoolean(4))
                    Assert.Equal(New Byte() {1, 2, 3}, CType(r.GetValue(5), Byte()))
                    Assert.False(r.Read())
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesNoRow()
        Using c = fx.Open()
            SqlServerFixture.Run(c, "CREATE TABLE Tx (ID int NOT NULL PRIMARY KEY)")
            Using tx = c.BeginTransaction()
                SqlServerFixture.Run(c, "INSERT INTO Tx (ID) VALUES (1)", tx)
                tx.Rollback()
            End Using
            Assert.Equal(0, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM Tx"))
            Using tx = c.BeginTransaction()
                SqlServerFixture.Run(c, "INSERT INTO Tx (ID) VALUES (2)", tx)
                tx.Commit()
            End Using
            Assert.Equal(2, SqlServerFixture.Scalar(c, "SELECT ID FROM Tx"))
        End Using
    End Sub

    ''' <summary>Queries in the shape 013, 020, 022 and 023 write them.</summary>
    <Fact>
    Public Sub ProjectQueriesRunOnMariaDb()
        Using c = fx.Open()
            SqlServerFixture.Run(c, "CREATE TABLE [LockStatus] ([StatusID] [int] IDENTITY(1, 1) NOT NULL PRIMARY KEY, [LockSN] [nvarchar](20) NULL, [Status] [nvarchar](20) NULL, " &
                "[InsertDate] [datetime] NULL, [OverdueTime] [datetime] NULL, [MoreData] [nvarchar](200) NULL, [Deleted] [bit] NOT NULL DEFAULT ((0)))")
            SqlServerFixture.Run(c, "INSERT INTO LockStatus (LockSN, Status, InsertDate, MoreData) VALUES ('L1', 'OPEN', DATEADD(day, -2, GETDATE()), 'T123 reason:detail text')")
            SqlServerFixture.Run(c, "INSERT INTO LockStatus (LockSN, Status, InsertDate, MoreData, Deleted) VALUES ('L1', 'OPEN', '2020-03-04 13:05:00', NULL, 'False')")
            SqlServerFixture.Run(c, "INSERT INTO LockStatus (LockSN, Status, InsertDate) VALUES ('L1', 'NARC', GETDATE())")
            Assert.Equal(3, CInt(SqlServerFixture.Scalar(c, "SELECT @@IDENTITY")))
            ' 022 clsUpdate, 020 modAlerts, 023 modMain
            Assert.Equal(2, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM LockStatus WHERE Status='OPEN' AND LockSN='L1' AND StatusID <= 3 AND InsertDate < DATEADD(day, -1, GETDATE())"))
            Assert.Equal(2, SqlServerFixture.Scalar(c, "SELECT TOP 1 StatusID FROM LockStatus WHERE LockSN='L1' AND Status<>'NARC' ORDER BY StatusID DESC"))
            SqlServerFixture.Run(c, "UPDATE LockStatus SET OverdueTime = DATEADD(mi,30,InsertDate) WHERE StatusID=2")
            Assert.Equal(30, SqlServerFixture.Scalar(c, "SELECT DATEDIFF(n, InsertDate, OverdueTime) FROM LockStatus WHERE StatusID=2"))
            Assert.Equal(1, SqlServerFixture.Scalar(c, "SELECT DATEDIFF(D, '2020-01-01 23:00', '2020-01-02 01:00')"))
            ' 022 modAuditProcessing: TOP inside IN (...)
            Assert.Equal(1, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM (SELECT TOP 500 StatusID FROM LockStatus WHERE LockSN = 'L1' AND StatusID IN (SELECT TOP 1 StatusID FROM LockStatus WHERE LockSN = 'L1' ORDER BY StatusID DESC) ORDER BY StatusID) AS t"))
            ' 023 modReportGen
            Using r = New SqlCommand("SELECT SUBSTRING(MoreData, 1, CHARINDEX(' ', MoreData, 1)) AS [Tag Number], RIGHT(MoreData, LEN(MoreData) - CHARINDEX(':', MoreData, 1)) AS [Detail] FROM LockStatus WHERE StatusID=1", c).ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal("T123 ", r("Tag Number"))
                Assert.Equal("detail text", r("Detail"))
            End Using
            Assert.Equal("Mar  4 2020  1:05PM", SqlServerFixture.Scalar(c, "SELECT CONVERT(VARCHAR, InsertDate, 0) AS [Event Date] FROM LockStatus WHERE StatusID=2"))
            ' 013 ADORecordset, 020 modAccessRights and eLock2_frmReadWrite, 022 AddColValForInsertUpdate
            Assert.Equal("°°§§##@@", SqlServerFixture.Scalar(c, "SELECT ISNULL(MoreData, '°°§§##@@') FROM LockStatus WHERE StatusID=2"))
            SqlServerFixture.Run(c, "UPDATE LockStatus SET Deleted='True' WHERE StatusID=3")
            Assert.Equal(1, SqlServerFixture.Scalar(c, "SELECT MAX(CAST(Deleted AS tinyint)) as aDeleted FROM LockStatus"))
            Assert.Equal(2, SqlServerFixture.Scalar(c, "SELECT SUM(IIF(Deleted = 0, 1, 0)) AS ActiveARCnt FROM LockStatus"))
        End Using
    End Sub

    ''' <summary>Schema patches in the shape 020's PatchDB and frmUpgradeWiz write them.</summary>
    <Fact>
    Public Sub ProjectSchemaPatchesRunOnMariaDb()
        Using c = fx.Open()
            Dim create = "IF  NOT EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[DrugWastes]') AND type in (N'U'))" & vbLf &
                "BEGIN" & vbLf & " CREATE TABLE [DrugWastes]( [ID] [Int] IDENTITY(1, 1) Not NULL, [TagNumber] [nvarchar](50) NULL, [Details] [nvarchar](max) NULL," &
                " [AddDate] [DateTime] Not NULL DEFAULT (getdate()), [Deleted] [bit] NOT NULL DEFAULT ((0))," &
                " Constraint [PK_DrugWaste] PRIMARY KEY NONCLUSTERED ( [ID] ASC ) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & vbLf &
                " ) ON [PRIMARY]" & vbLf & "END"
            SqlServerFixture.Run(c, create)
            SqlServerFixture.Run(c, "INSERT INTO DrugWastes (TagNumber) VALUES ('T1')")
            SqlServerFixture.Run(c, create)   ' the table stands: nothing happens
            Assert.Equal(1, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM DrugWastes"))
            SqlServerFixture.Run(c, "CREATE TABLE InterfaceUsers (Name VARCHAR(20), Supervisor SMALLINT NULL)")
            SqlServerFixture.Run(c, "INSERT INTO InterfaceUsers (Name, Supervisor) VALUES ('op', 7)")
            SqlServerFixture.Run(c, "ALTER TABLE InterfaceUsers ALTER COLUMN Supervisor INT NOT NULL")
            SqlServerFixture.Run(c, "EXEC sp_rename 'InterfaceUsers.Supervisor', 'Acl', 'COLUMN'")
            Assert.Equal(7, SqlServerFixture.Scalar(c, "SELECT Acl FROM InterfaceUsers"))
            SqlServerFixture.Run(c, "TRUNCATE TABLE InterfaceUsers")
            Assert.Equal(0, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM InterfaceUsers"))
            ' DoUpdate566/567 and DropAllConstraintsForAColumn: primary key and column defaults
            SqlServerFixture.Run(c, "CREATE TABLE [dbo].[lsLocks] ([LockSN] [nvarchar](16) NOT NULL, [RecordType] [smallint] NULL, [Latch2Mode] [int] NULL CONSTRAINT [DF_lsLocks_Latch2Mode] DEFAULT ((1)), " &
                "[PollTime] [datetime] NULL DEFAULT (getdate()), CONSTRAINT [PK_dbo.lsLocks] PRIMARY KEY ([LockSN]))")
            SqlServerFixture.Run(c, "ALTER TABLE dbo.lsLocks DROP CONSTRAINT [PK_dbo.lsLocks];" & vbLf & "ALTER TABLE dbo.lsLocks ADD CONSTRAINT UQ_LockSN_RecordType UNIQUE (LockSN, RecordType);")
            SqlServerFixture.Run(c, "ALTER TABLE [lsLocks] DROP CONSTRAINT [DF_lsLocks_Latch2Mode]")
            SqlServerFixture.Run(c, "DECLARE @tableName VARCHAR(MAX) = 'lsLocks';" & vbLf & "DECLARE @columnName VARCHAR(MAX) = 'PollTime';" & vbLf & "DECLARE @ConstraintName nvarchar(200);" & vbLf &
                "SELECT @ConstraintName = Name FROM SYS.DEFAULT_CONSTRAINTS WHERE PARENT_OBJECT_ID = OBJECT_ID(@tableName) AND PARENT_COLUMN_ID = (" & vbLf &
                "SELECT column_id FROM sys.columns WHERE NAME = @columnName AND object_id = OBJECT_ID(@tableName));" & vbLf &
                "IF @ConstraintName IS NOT NULL" & vbLf & "EXEC('ALTER TABLE '+@tableName+' DROP CONSTRAINT ' + @ConstraintName);")
            SqlServerFixture.Run(c, "INSERT INTO lsLocks (LockSN, RecordType) VALUES ('L1', 1)")
            SqlServerFixture.Run(c, "INSERT INTO lsLocks (LockSN, RecordType) VALUES ('L1', 2)")
            Assert.Equal(2, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM lsLocks WHERE Latch2Mode IS NULL AND PollTime IS NULL"))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorsSurfaceAsSqlException()
        Using c = fx.Open()
            Dim missing = Assert.Throws(Of SqlException)(Sub() SqlServerFixture.Scalar(c, "SELECT * FROM NoSuchTable"))
            Assert.Equal(208, missing.Number)
            SqlServerFixture.Run(c, "CREATE TABLE Uniq (ID int NOT NULL PRIMARY KEY)")
            SqlServerFixture.Run(c, "INSERT INTO Uniq (ID) VALUES (1)")
            Dim dup = Assert.Throws(Of SqlException)(Sub() SqlServerFixture.Run(c, "INSERT INTO Uniq (ID) VALUES (1)"))
            Assert.Equal(2627, dup.Number)
            Assert.Equal(1, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM Uniq"))   ' the connection goes on
        End Using
    End Sub

    <Fact>
    Public Sub SqlBulkCopyLoadsRows()
        Using c = fx.Open()
            SqlServerFixture.Run(c, "CREATE TABLE lsLockBin (LockSN nvarchar(20) NOT NULL, Page int NOT NULL, Bin varbinary(max) NULL, Stamp datetime NULL)")
            Dim table As New DataTable()
            table.Columns.Add("LockSN", GetType(String))
            table.Columns.Add("Page", GetType(Integer))
            table.Columns.Add("Bin", GetType(Byte()))
            table.Columns.Add("Stamp", GetType(DateTime))
            For page = 1 To 3
                table.Rows.Add("L1", page, New Byte() {CByte(page), 0, 255}, New DateTime(2022, 1, page))
            Next
            Using bulk As New SqlBulkCopy(c) With {.DestinationTableName = "lsLockBin"}
                bulk.WriteToServer(table)
            End Using
            Assert.Equal(3, SqlServerFixture.Scalar(c, "SELECT COUNT(*) FROM lsLockBin WHERE LockSN = 'L1'"))
            Using r = New SqlCommand("SELECT Bin, Stamp FROM lsLockBin WHERE Page = 2", c).ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal(New Byte() {2, 0, 255}, CType(r(0), Byte()))
                Assert.Equal(New DateTime(2022, 1, 2), r.GetDateTime(1))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OdbcDsnReachesTheServer()
        Using c = fx.Open()
            SqlServerFixture.Run(c, "CREATE TABLE DbKeys (DbKeyName nvarchar(50) NOT NULL, DbKeyValue nvarchar(255) NULL, DbKeyDate datetime NULL)")
        End Using
        Using o As New OdbcConnection($"DSN={SqlServerFixture.Dsn};UID={fx.User};PWD={fx.Password}")
            o.Open()
            Using ins As New OdbcCommand("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES(?, ?, GETDATE())", o)
                ins.Parameters.AddWithValue("name", "ScriptLevel")
                ins.Parameters.AddWithValue("value", "566")
                Assert.Equal(1, ins.ExecuteNonQuery())
            End Using
            Using sel As New OdbcCommand("SELECT Top 1 DbKeyValue FROM DbKeys WHERE DBKeyName = 'ScriptLevel'", o)
                Assert.Equal("566", sel.ExecuteScalar())
            End Using
        End Using
    End Sub
End Class
