' Builds read-only queries over an Entity Framework context for drug logs, drugs, containers, drug
' types and incidents. Every method is Shared and uses the caller's context, so the caller owns
' that context's lifetime. Most methods return deferred IQueryables that hit the database only
' when enumerated, while GetDrugsNew runs its raw SQL at once. The two union methods merge live
' and archived log rows into one DrugLogCommon shape, and most lookups skip rows flagged Deleted.
Imports System.Data.Entity
Imports ZenteBex.lvupdate

Public NotInheritable Class NarcIdController

    ''' <summary>
    ''' The constructor is private and throws, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
        Throw New Exception("Can't initialize this class.")
    End Sub


    ''' <summary>
    ''' Each log table is left-outer-joined to Locks on LockSN through Group Join plus
    ''' DefaultIfEmpty, so a log whose lock serial has no match is still returned and its
    ''' LockLocation comes back null from SQL.
    ''' </summary>
    Public Shared Function DrugLogsUnion(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of DrugLogCommon)


        Dim tagQuery = From log In db.DrugLogs
                       Group Join lock In db.Locks On log.LockSN Equals lock.LockSN
                       Into res = Group
                       From lcs In res.DefaultIfEmpty
                       Select New DrugLogCommon With {
                           .ID = log.ID,
                           .AccessCodeUsed = log.AccessCodeUsed,
                           .EventDate = log.EventDate,
                           .IncidentNumber = log.IncidentNumber,
                           .InsertDate = log.InsertDate,
                           .LockName = log.LockName,
                           .LockSN = log.LockSN,
                           .Status = log.Status,
                           .TagNumber = log.TagNumber,
                           .TypeOfAccess = log.TypeOfAccess,
                           .Username = log.Username,
                           .LockLocation = lcs.LockLocation}
        Dim logsArchiveQuery = From logArchive In db.DrugLogsArchives
                               Group Join lock In db.Locks On logArchive.LockSN Equals lock.LockSN Into res = Group
                               From lcs In res.DefaultIfEmpty
                               Select New DrugLogCommon With {
                                   .ID = logArchive.ID,
                                   .AccessCodeUsed = logArchive.AccessCodeUsed,
                                   .EventDate = logArchive.EventDate,
                                   .IncidentNumber = logArchive.IncidentNumber,
                                   .InsertDate = logArchive.InsertDate,
                                   .LockName = logArchive.LockName,
                                   .LockSN = logArchive.LockSN,
                                   .Status = logArchive.Status,
                                   .TagNumber = logArchive.TagNumber,
                                   .TypeOfAccess = logArchive.TypeOfAccess,
                                   .Username = logArchive.Username,
                                   .LockLocation = lcs.LockLocation
                               }
        ' Union, unlike Concat, drops rows equal in every projected field, so a row copied
        ' unchanged into the archive appears only once.
        Return tagQuery.Union(logsArchiveQuery)

    End Function

    ''' <summary>
    ''' Projects only ID, EventDate, Status and TagNumber, and keeps rows whose Status is non-null
    ''' and not blank after trimming; because fewer fields are compared, Union merges more
    ''' coinciding rows than in DrugLogsUnion.
    ''' </summary>
    Public Shared Function DrugLogsUnionForTagEditor(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of DrugLogCommon)
        Dim tagQuery = From log In db.DrugLogs
                       Where log.Status <> Nothing AndAlso log.Status.Trim() <> ""
        Select New DrugLogCommon With {
                           .ID = log.ID,
                           .EventDate = log.EventDate,
                           .Status = log.Status,
                           .TagNumber = log.TagNumber}
        Dim logsArchiveQuery = From logArchive In db.DrugLogsArchives
                               Where logArchive.Status <> Nothing AndAlso logArchive.Status.Trim() <> ""
        Select New DrugLogCommon With {
                                   .ID = logArchive.ID,
                                   .EventDate = logArchive.EventDate,
                                   .Status = logArchive.Status,
                                   .TagNumber = logArchive.TagNumber}
        Return tagQuery.Union(logsArchiveQuery)
    End Function
    Public Shared Function TagEditor(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of lvupdate.Models.ContextSQL.Drug)
        ' Include eager-loads Container and DrugType in the same query, so reading them later
        ' needs no extra query per drug.
        Return From e In db.Drugs.Include(Function(e) e.Container).Include(Function(e) e.DrugType) Where e.Deleted = False

    End Function

    Public Shared Function GetContainers(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of lvupdate.Models.ContextSQL.Container)
        Return From container In db.Containers Where container.Deleted = False Order By container.ContainerName
    End Function

    Public Shared Function GetDrugs(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of lvupdate.Models.ContextSQL.Drug)
        Return From drug In db.Drugs Where drug.Deleted = False
    End Function
    Public Shared Function GetDrugsNew(db As lvupdate.Models.ContextSQL.ContextSql) As List(Of DrugWithLatestStatus)

        ' ROW_NUMBER per TagNumber, ordered by EventDate then ID descending, marks each tag's
        ' newest log with a non-empty Status as rn 1. ID breaks ties, so two logs at the same time
        ' with IDs 5 and 7 yield ID 7's status. The left join keeps drugs with no such log, and
        ' the rn/NULL filter admits them with a NULL LatestStatus. SELECT * under UNION ALL needs
        ' both log tables to have matching column order.
        Dim sql = "
            WITH LatestLog AS (
	            SELECT CombinedLogs.*, ROW_NUMBER() OVER (PARTITION BY TagNumber ORDER BY EventDate DESC, ID DESC) AS rn
				FROM (
		            SELECT *
		            FROM DrugLogs
					WHERE Status IS NOT NULL AND Status <> ''
		            UNION ALL
		            SELECT *
		            FROM DrugLogsArchive
					WHERE Status IS NOT NULL AND Status <> ''
	            ) AS CombinedLogs
            )
            SELECT  l.Status As LatestStatus, i.*
            FROM Drugs As i
            LEFT JOIN LatestLog l ON i.TagNumber = l.TagNumber
			WHERE i.Deleted = 0 AND (l.rn = 1 OR l.Status IS NULL)
        "
        ' SqlQuery maps result columns to DrugWithLatestStatus properties by name, and ToList
        ' executes the query immediately.
        Return db.Database.SqlQuery(Of DrugWithLatestStatus)(sql).ToList

    End Function
    Public Shared Function GetDrugTypes(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of lvupdate.Models.ContextSQL.DrugType)
        Dim q = From drugType In db.DrugTypes Where drugType.Deleted = False

        Return q
    End Function
    Public Shared Function GetIncidents(db As lvupdate.Models.ContextSQL.ContextSql) As IQueryable(Of lvupdate.Models.ContextSQL.Incident)
        Return From e In db.Incidents Where e.Deleted = False

    End Function


End Class
