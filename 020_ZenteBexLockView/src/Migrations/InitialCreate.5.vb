' Describes eight column sets for the InitialCreate migration as anonymous objects, one per shared
' function. Each function takes an Entity Framework ColumnBuilder and returns an object whose
' property names become column names, while the builder calls set type, length, nullability,
' Unicode and identity. The builder only records column descriptions, and nothing reaches the
' database until a migration applies them. The functions share no state, so they can be called in
' any order.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Builders

Namespace Migrations
    Partial Public NotInheritable Class InitialCreate
        Inherits DbMigration

        ''' <summary>
        ''' Every column except FateCode is declared NOT NULL. LockSN is capped at 16 characters
        ''' here but at 50 in the other sets that carry a LockSN.
        ''' </summary>
        Private Shared Function TagColumns(c As ColumnBuilder) As Object
            ' Columns that omit nullable, such as FateCode, are not marked NOT NULL by the SQL
            ' generator, so they accept nulls.
            Return New With
                {
                    .TagNumber = c.String(nullable:=False, maxLength:=50),
                    .LockSN = c.String(nullable:=False, maxLength:=16),
                    .LocalID = c.String(nullable:=False, maxLength:=4),
                    .Tamper = c.Boolean(nullable:=False),
                    .Limbo = c.Boolean(nullable:=False),
                    .NotifyIfAbsent = c.Boolean(nullable:=False),
                    .LastSeenDate = c.DateTime(nullable:=False),
                    .FateCode = c.String(maxLength:=4)
                }
        End Function

        ''' <summary>
        ''' Holds a from/to pair for each weekday, Sunday through Saturday. That gives 14 optional
        ''' 50-character text columns plus the generated DTRID key, 15 columns in all.
        ''' </summary>
        Private Shared Function TimeRangeColumns(c As ColumnBuilder) As Object
            ' The times are stored as strings, so the schema does not check their format or
            ' ordering.
            Return New With
                {
                    .DTRID = c.Int(nullable:=False, identity:=True),
                    .SunF = c.String(maxLength:=50),
                    .SunT = c.String(maxLength:=50),
                    .MonF = c.String(maxLength:=50),
                    .MonT = c.String(maxLength:=50),
                    .TueF = c.String(maxLength:=50),
                    .TueT = c.String(maxLength:=50),
                    .WedF = c.String(maxLength:=50),
                    .WedT = c.String(maxLength:=50),
                    .ThuF = c.String(maxLength:=50),
                    .ThuT = c.String(maxLength:=50),
                    .FriF = c.String(maxLength:=50),
                    .FriT = c.String(maxLength:=50),
                    .SatF = c.String(maxLength:=50),
                    .SatT = c.String(maxLength:=50)
                }
        End Function

        ''' <summary>
        ''' DbKeyValue has no maxLength, so on SQL Server it becomes an nvarchar(max) column.
        ''' DbKeyName is limited to 255 characters.
        ''' </summary>
        Private Shared Function DbKeyColumns(c As ColumnBuilder) As Object
            Return New With
                {
                    .DbKeyName = c.String(nullable:=False, maxLength:=255),
                    .DbKeyValue = c.String(nullable:=False),
                    .DbKeyDate = c.DateTime(nullable:=True)
                }
        End Function

        ''' <summary>
        ''' All four columns are required. With unicode:=False they map to non-Unicode text, so
        ''' DestType is a single varchar(1) character on SQL Server.
        ''' </summary>
        Private Shared Function DestinationColumns(c As ColumnBuilder) As Object
            Return New With
                {
                    .DestID = c.Int(nullable:=False, identity:=True),
                    .DestName = c.String(nullable:=False, maxLength:=30, unicode:=False),
                    .DestType = c.String(nullable:=False, maxLength:=1, unicode:=False),
                    .DestAddress = c.String(nullable:=False, maxLength:=200, unicode:=False)
                }
        End Function

        ''' <summary>
        ''' ID uses identity:=False, so the database does not generate it and each insert must
        ''' supply its value.
        ''' </summary>
        Private Shared Function EventColumns(c As ColumnBuilder) As Object
            ' EventDate and InsertDate are the only required columns besides ID. All text columns
            ' are optional, and Status allows 200 characters where the rest allow 50.
            Return New With
                {
                    .ID = c.Int(nullable:=False, identity:=False),
                    .EventDate = c.DateTime(nullable:=False),
                    .InsertDate = c.DateTime(nullable:=False),
                    .TagNumber = c.String(maxLength:=50),
                    .IncidentNumber = c.String(maxLength:=50),
                    .LockSN = c.String(maxLength:=50),
                    .Username = c.String(maxLength:=50),
                    .TypeOfAccess = c.String(maxLength:=50),
                    .AccessCodeUsed = c.String(maxLength:=50),
                    .Status = c.String(maxLength:=200),
                    .LockName = c.String(maxLength:=50)
                }
        End Function

        ''' <summary>
        ''' Same columns as the session access set below, plus the caller-supplied RecordID key and
        ''' an ordering of LockSN first.
        ''' </summary>
        Private Shared Function LockAccessColumns(c As ColumnBuilder) As Object
            ' DateOfEntry and TimeOfEntry are separate DateTime columns, and both allow nulls.
            Return New With
                {
                    .RecordID = c.Int(nullable:=False, identity:=False),
                    .LockSN = c.String(nullable:=False, maxLength:=50),
                    .SessionID = c.String(maxLength:=50),
                    .Username = c.String(maxLength:=50),
                    .TypeofAccess = c.String(maxLength:=50),
                    .AccessCodeUsed = c.String(maxLength:=50),
                    .Status = c.String(maxLength:=200, unicode:=False),
                    .StatusCode = c.String(maxLength:=50),
                    .ExtraData = c.String(maxLength:=50),
                    .DateOfEntry = c.DateTime(),
                    .TimeOfEntry = c.DateTime()
                }
        End Function

        ''' <summary>
        ''' RecordID is generated by the database. LastNumber is a required integer that is not an
        ''' identity, so its value always comes from the inserting code.
        ''' </summary>
        Private Shared Function SessionReadColumns(c As ColumnBuilder) As Object
            ' Archived is a required bit, so inserts must set it explicitly or rely on a default.
            Return New With
                {
                    .RecordID = c.Int(nullable:=False, identity:=True),
                    .SessionID = c.String(maxLength:=50),
                    .LastNumber = c.Int(nullable:=False, identity:=False),
                    .DateTimeRead = c.DateTime(),
                    .Archived = c.Boolean(nullable:=False),
                    .LockSN = c.String(nullable:=False, maxLength:=50),
                    .LockName = c.String(maxLength:=50, unicode:=False)
                }
        End Function

        ''' <summary>
        ''' Unlike the lock access set, RecordID here is generated by the database (identity:=True).
        ''' </summary>
        Private Shared Function SessionAccessColumns(c As ColumnBuilder) As Object
            ' Only RecordID and LockSN are required. Status is non-Unicode and up to 200
            ' characters.
            Return New With
                {
                    .RecordID = c.Int(nullable:=False, identity:=True),
                    .SessionID = c.String(maxLength:=50),
                    .Username = c.String(maxLength:=50),
                    .TypeofAccess = c.String(maxLength:=50),
                    .AccessCodeUsed = c.String(maxLength:=50),
                    .Status = c.String(maxLength:=200, unicode:=False),
                    .StatusCode = c.String(maxLength:=50),
                    .ExtraData = c.String(maxLength:=50),
                    .DateOfEntry = c.DateTime(),
                    .TimeOfEntry = c.DateTime(),
                    .LockSN = c.String(nullable:=False, maxLength:=50)
                }
        End Function
    End Class
End Namespace
