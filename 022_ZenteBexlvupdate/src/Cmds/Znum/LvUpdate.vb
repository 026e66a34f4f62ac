' Builds serial command strings for the Z-numbered protocol, parses their hex-framed replies, and
' wraps database reads and writes for users, notification recipients, service providers and locks.
' Each Znum subclass supplies its Requests, each with a wait in ms. SetResponse splits a reply
' into fixed hex fields and then calls the subclass's SetSpecificResponse to pull typed values
' from the data part. The controllers are static helpers; except for AuditController and
' LockSyncController, their private constructors throw. Each NotifierController method opens its
' own ContextSql, applies one change and saves once.
Imports System.Data.Entity
Imports IxlaLix
Imports IxlaLix.Product
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.ContextSQL

Namespace Cmds.Znum
    Public Class WifiModuleCmd
        Inherits Znum
        ''' <summary>
        ''' Each request below is this prefix plus a command suffix, so PowerOn sends
        ''' "Z:107E101003".
        ''' </summary>
        Const Prefix As String = "Z:107E1010"
        Public ReadOnly PowerOn As New ZnumRequest() With {.Raw = Prefix & "03", .Wait = 100}
        Public ReadOnly PowerOff As New ZnumRequest() With {.Raw = Prefix & "04", .Wait = 100}
        Public ReadOnly ModuleTest As New ZnumRequest() With {.Raw = Prefix & "06" & "101010" & "1C", .Wait = 0}
        ''' <summary>
        ''' Both sequences turn the module off, on, run the test, then off again. They are separate
        ''' arrays, and because ZnumRequest is a structure each element is a copy of the field
        ''' above. These fields are declared after the requests, so the requests are set when the
        ''' arrays are built.
        ''' </summary>
        Dim _Requests As ZnumRequest() = {PowerOff, PowerOn, ModuleTest, PowerOff}
        Dim _PowerCycle As ZnumRequest() = {PowerOff, PowerOn, ModuleTest, PowerOff}

        Public Overrides ReadOnly Property Requests As ZnumRequest()
            Get
                Return _Requests
            End Get
        End Property

        Public ReadOnly Property PowerCycle As ZnumRequest()
            Get
                Return _PowerCycle
            End Get
        End Property

        Public Property WifiModule As IxlaLix.Helper.WifiModuleType = IxlaLix.Helper.WifiModuleType.V219


        ''' <summary>
        ''' Only ever upgrades the module to V222, when the reply data ends in "55". Any other reply
        ''' leaves the current value, which starts as V219 and is never reset here.
        ''' </summary>
        Public Overrides Sub SetSpecificResponse()
            If BaseResponse.Data.EndsWith("55") Then
                WifiModule = IxlaLix.Helper.WifiModuleType.V222
            End If
        End Sub
    End Class
    Public MustInherit Class Znum
        Implements IZnum
        Public Const ResponseStartsWith As String = "%Z:"

        Public MustOverride ReadOnly Property Requests As ZnumRequest() Implements IZnum.Requests

        Public MustOverride Sub SetSpecificResponse()
        Property BaseResponse As ZnumResponse Implements IZnum.BaseResponse


        Protected Sub New()

        End Sub

        Public Function IsResponseValid(str As String) As Boolean Implements IZnum.IsResponseValid
            ' SetResponse reads fixed offsets up to index 11, so callers should check with this
            ' first; shorter strings would make its Substring calls throw.
            Return str.StartsWith(ResponseStartsWith) AndAlso str.Length >= 11
        End Function

        Public Function HasResponse() As Boolean Implements IZnum.HasResponse
            ' BaseResponse is a structure, so before any SetResponse its Raw is Nothing and this
            ' returns False.
            Return Not String.IsNullOrWhiteSpace(BaseResponse.Raw)
        End Function


        ''' <summary>
        ''' Each two-character field is hex. For "%Z:0A8101040102" this gives Checksum 10,
        ''' CmdResponse 129, SequnceNumber 1, Length 4 and Data "0102". Non-hex characters make
        ''' Convert.ToInt32 throw a FormatException. Length is stored as parsed and is not checked
        ''' against Data.
        ''' </summary>
        Public Sub SetResponse(str As String) Implements IZnum.SetResponse
            BaseResponse = New ZnumResponse With {
                .Raw = str,
                .Checksum = Convert.ToInt32(str.Substring(3, 2), 16),
                .CmdResponse = Convert.ToInt32(str.Substring(5, 2), 16),
                .SequnceNumber = Convert.ToInt32(str.Substring(7, 2), 16),
                .Length = Convert.ToInt32(str.Substring(9, 2), 16),
                .Data = str.Substring(11, str.Length - 11)
            }
            ' Runs last, so subclasses can rely on BaseResponse being fully filled in.
            SetSpecificResponse()
        End Sub
    End Class
    Public Structure ZnumRequest
        Public Property Raw As String
        ''' <summary>ms</summary>
        Public Property Wait As Integer
    End Structure
    Public Structure ZnumResponse
        Public Property Raw As String
        Public Property Checksum As Integer
        Public Property CmdResponse As Integer
        Public Property SequnceNumber As Integer
        Public Property Length As Integer
        Public Property Data As String
    End Structure
    Public Class SerialAndFwVersionCmd
        Inherits Znum

        Dim _Requests As ZnumRequest() = {
                New ZnumRequest() With {.Raw = "Z:05010004", .Wait = 100} ' 2019-05-20 item 7
                }

        Public Overrides ReadOnly Property Requests As ZnumRequest()
            Get
                Return _Requests
            End Get
        End Property

        Public Property Serial As String
        Public Property FwVerbose As String
        Public Overrides Sub SetSpecificResponse()
            ' The first 16 characters of the data are the serial, and the rest is passed to
            ' HexStringToAscii. With exactly 16 characters the firmware text is built from an
            ' empty string. With fewer, both properties keep their previous values, which start as
            ' Nothing.
            If BaseResponse.Data.Length >= 16 Then
                FwVerbose = Helpers.UtilHelper.HexStringToAscii(BaseResponse.Data.Substring(16, BaseResponse.Data.Length - 16))
            End If
            If BaseResponse.Data.Length >= 16 Then
                Serial = BaseResponse.Data.Substring(0, 16)
            End If
        End Sub
    End Class
End Namespace

Namespace Controllers
    Public NotInheritable Class UserController
        Private Sub New()
            Throw New Exception("Can't initialize this class.")
        End Sub
        Public Shared Function GetUserIdByName(name As String) As Integer
            Try
                ' "-BLANK-" returns 0 without a query. Quotes are doubled for the SQL literal, so
                ' "O'Neil" becomes 'O''Neil'. Any exception is logged and also ends in 0.
                If name <> "-BLANK-" Then
                    Return LvuUtility.GetSqlScalar($"SELECT UserID FROM UserDef WHERE Username = '{Replace(name, "'", "''")}'")
                End If
            Catch ex As Exception
                LogThisIDE_LVU(ex)
            End Try
            Return 0
        End Function
    End Class
    Public NotInheritable Class NotifierController
        Private Sub New()
            Throw New Exception("Can't initialize this class.")
        End Sub

        Public Shared Sub RecipDeviceDeleteByRecipId(recipId As Integer)
            Using db = New Models.ContextSQL.ContextSql
                ' ToList loads the matching rows before RemoveRange. If none match, SaveChanges
                ' has nothing to write.
                db.RecipDevices.RemoveRange(db.RecipDevices.Where(Function(e) e.RecipID = recipId).ToList())
                db.SaveChanges()
            End Using
        End Sub
        Public Shared Sub RecipDeviceUpsert(obj As Models.ContextSQL.RecipDevice)
            Using db = New Models.ContextSQL.ContextSql
                ' A row is matched on the pair of recipient and device type. If it exists, only
                ' DeviceActive and DeviceNumber are copied onto it, and obj itself is not added to
                ' the context.
                Dim box = db.RecipDevices.FirstOrDefault(Function(e) e.RecipID = obj.RecipID AndAlso e.DeviceType = obj.DeviceType)
                If box Is Nothing Then
                    db.RecipDevices.Add(obj)
                Else
                    box.DeviceActive = obj.DeviceActive
                    box.DeviceNumber = obj.DeviceNumber
                End If
                db.SaveChanges()
            End Using
        End Sub
        Public Shared Sub ServiceRecipientUpsert(obj As Models.ContextSQL.Recipient)
            Using db = New Models.ContextSQL.ContextSql
                ' Matched on RecipID alone. An existing row gets the six listed fields from obj,
                ' and any other fields stay as stored.
                Dim box = db.Recipients.FirstOrDefault(Function(e) e.RecipID = obj.RecipID)
                If box Is Nothing Then
                    db.Recipients.Add(obj)
                Else
                    box.RecipName = obj.RecipName
                    box._Global = obj._Global
                    box.Notes = obj.Notes
                    box.Availability = obj.Availability
                    box.NotifyOf = obj.NotifyOf
                    box.Deleted = obj.Deleted
                End If
                db.SaveChanges()
            End Using
        End Sub
        ''' <exception cref="ArgumentNullException"></exception>
        Public Shared Sub ServiceProviderTurnOff(str As String)
            Using db = New Models.ContextSQL.ContextSql
                Dim box = db.ServiceProviders.FirstOrDefault(Function(e) e.ProviderName = str)
                If box Is Nothing Then
                    ' A provider turned off before stays off.
                    Dim offName = $"{str} OFF"
                    If db.ServiceProviders.Any(Function(e) e.ProviderName = offName) Then Return
                    ' Reached only when neither the plain name nor its " OFF" form exists.
                    Throw New ArgumentNullException
                End If
                ' The " OFF" suffix means a later lookup by the original name finds nothing, and
                ' ServiceProviderUpsert with that name adds a new row.
                box.ProviderName = $"{str} OFF"
                db.SaveChanges()
            End Using
        End Sub
        Public Shared Sub ServiceProviderUpsert(obj As Models.ContextSQL.ServiceProvider)
            Using db = New Models.ContextSQL.ContextSql
                ' The match is by name, so a provider renamed to "name OFF" by
                ' ServiceProviderTurnOff is not found here under its plain name.
                Dim box = db.ServiceProviders.FirstOrDefault(Function(e) e.ProviderName = obj.ProviderName)
                If box Is Nothing Then
                    db.ServiceProviders.Add(obj)
                Else
                    box.ProviderName = obj.ProviderName
                    box.ProviderType = obj.ProviderType
                    box.LoginName = obj.LoginName
                    box.LoginPW = obj.LoginPW
                    box.MiscObj = obj.MiscObj
                    box.URL = obj.URL
                End If
                db.SaveChanges()
            End Using
        End Sub
    End Class

    Public Class AuditController
        Public Sub New()

        End Sub
        Private Property _product As ILock
        ''' <summary>
        ''' Returns Me so the call can chain, as in New
        ''' AuditController().SetProduct(p).RuleCheck(s). RuleCheck dereferences _product, so this
        ''' must be called first.
        ''' </summary>
        Public Function SetProduct(product As ILock) As AuditController
            Me._product = product
            Return Me
        End Function

        Public Sub RuleCheck(ByRef s As String)
            ' Compares exact runtime types, so subclasses of MatrixTwo get no rewriting.
            If _product.GetType = GetType(MatrixTwo) Then
                ' remark any rules that block audit record reading
                If s.Contains("Main Cart Latch") Then
                    s = "" ' 3.67 do not report at all - human error
                    Exit Sub
                ElseIf s.Contains("Main Cart Key") Then
                    s = "" ' 3.67 do not report at all - obsolete commmand
                    Exit Sub
                ElseIf s.Contains("CS-31 Key") Then
                    'when removing MC in powersave, an unlock audit was recorded after the lock command but before the lock audit
                    s = "" ' 3.67 do not report at all - this was added to remave confusion with help desk
                    Exit Sub
                ElseIf s.Contains("CS-31 Latch") Then
                    s = s.Replace("CS-31 Latch", "Test Servos Screen") ' most likely human error
                    Exit Sub
                ElseIf s.Contains("CS-4") Then
                    s = s.Replace("CS-4", "Main Latch 1")
                    Exit Sub
                ElseIf s.Contains("CS-5") Then
                    s = s.Replace("CS-5", "Main Latch 2")
                    Exit Sub
                End If

            End If
        End Sub

    End Class
    Public NotInheritable Class LocksController
        Private Sub New()
            Throw New Exception("Can't initialize this class.")
        End Sub

        Public Shared Function GetJcObject(sn As String) As JColDLL.jCollection
            Return GetJcObjectFromLocksLvu(sn)
        End Function

        Public Shared Function GetNarcLocks(DbContext As ContextSql) As IQueryable(Of Models.ContextSQL.Lock)
            ' Takes the first two characters of SsnEndsWith from each lock product flagged
            ' IsNarcId.
            Dim lockIds = (From e In IxlaLix.Helper.ProductHelper.LockProducts Where e.IsNarcId Select Left(e.SsnEndsWith, 2)).ToList
            ' Keeps locks whose serial has one of those codes at characters 5 and 6. For example,
            ' serial "AB12XY99" is tested with "XY". The query is deferred, so DbContext must stay
            ' undisposed until the caller enumerates it.
            Return _
                DbContext.Locks.Where(
                Function(e) lockIds.Contains(
                    e.LockSN.Substring(4, 2))).Include(Function(e) e.LsLock)
        End Function
        Public Shared Sub UpdateJcObjectNow(value As String, sn As String)
            ' Quotes are doubled in both values for the SQL literals. Db.TimeFunction is put in
            ' unquoted, so it must be an SQL expression. Only lsLocks rows with RecordType 1 get
            ' the new time.
            Db.ExecuteSqlRS($"UPDATE Locks SET jcObject='{Replace(value, "'", "''")}' WHERE LockSN='{Replace(sn, "'", "''")}'")
            Db.ExecuteSqlRS($"UPDATE lsLocks SET UpdateTime = {Db.TimeFunction} WHERE LockSN = '{Replace(sn, "'", "''")}' AND RecordType = 1")
        End Sub
    End Class


    ''' <summary>
    ''' Pairs a lock's jCollection with its product. Both fields are read-only after construction.
    ''' </summary>
    Public Class LockSyncController
        Public ReadOnly SOT As JColDLL.jCollection
        Public ReadOnly Product As IxlaLix.Product.ILock
        Sub New(sot As jCollection, product As ILock)
            Me.SOT = sot
            Me.Product = product
        End Sub
    End Class
End Namespace
