' Applies fate changes reported in safe audit packets to inventory and drug records and logs them,
' and resolves credential strings to user names for entry logging. ProcessDrugFate reads the fate
' codes from the packet, updates the Inventory and Drug rows, and may call CreateIncident; it then
' writes a narc log and an EntryLog row through InsertEntryLog. InsertEntryLog calls
' SetUserDetails to name the user. When the normal lookup fails, SetUserDetails decodes the card's
' bits and matches users by facility code, using AddCredsToFcuformat and the masked-binary
' helpers. The module fields _narcUsername, _narcAccessCodeUsed, _narcTypeOfAccess and _unameWas
' are shared state, and _unameWas makes entries depend on the order they are logged. Exceptions
' are caught and passed to LogThisIDE_LVU instead of being rethrown.
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Linq
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvCred
Imports IxlaLix.Prox

Partial Public Module modAuditProcessing


    ''' <summary>
    ''' Packet layout as read here: characters 4–7 hold the old fate code, which is also the
    ''' inventory LocalID. Characters 8–11 hold the new fate code, and an optional hex incident
    ''' number starts at character 14. Any validation failure throws into the local Catch, so the
    ''' caller never sees an error and nothing is saved.
    ''' </summary>
    Private Sub ProcessDrugFate(lsn As String, packet As String, [date] As Date, sessionId As String)
        Try
            Dim newFateCode As String
            Dim oldFateCode As String
            ' A packet shorter than 12 characters makes Substring throw, and the error is logged.
            newFateCode = packet.Substring(8, 4)
            oldFateCode = packet.Substring(4, 4)
            Using context As New ContextSql()
                Dim inventoryRecord As Inventory
                ' The new code must exist in Fates, because its Description drives every branch
                ' below.
                Dim fateRecord As Fate = context.Fates.
                FirstOrDefault(Function(e) e.Code = newFateCode)

                If fateRecord Is Nothing Then
                    Throw New Exception("Fate doesn't exists.")
                End If
                Dim narcAbsentFateStatus As String
                ' This one status text is reused for the lock status row, the narc log and the
                ' entry log.
                narcAbsentFateStatus = StatusNarcAbsentReason & fateRecord.Description
                ' Lock is eager-loaded so LockName can be read for the messages and the narc log
                ' without another query.
                inventoryRecord = context.Inventories.Include(Function(e) e.Lock).
                FirstOrDefault(Function(e) e.LockSN = lsn AndAlso
                                           e.LocalID = oldFateCode)

                If inventoryRecord Is Nothing Then
                    Throw New Exception(
                        $"Missing inventory for lsn: {lsn} localId: {oldFateCode}.")
                End If
                'Ignore fate reported by a safe after the Narc has been transferred to another Safe
                If NarcHasLaterLastSeenDate(inventoryRecord.TagNumber, inventoryRecord.LastSeenDate, lsn) Then
                    ' Throwing here sends control to the Catch, so a stale fate from a previous
                    ' safe is only logged and changes nothing.
                    Throw New Exception(
                        $"IGNORING FATE reported by Safe {inventoryRecord.Lock.LockName} AFTER Narc {inventoryRecord.TagNumber} was transferred to another Safe.")
                End If

                ' The drug is found by the inventory record's tag number, not by the lock.
                Dim drugRecord As Drug = context.Drugs.
                FirstOrDefault(Function(e) e.TagNumber = inventoryRecord.TagNumber)

                If drugRecord Is Nothing Then
                    Throw New Exception("Drug doesn't exists.")
                End If
                Dim incidentNumber As String = ""

                ' The comparison ignores case. On this branch the drug is always deactivated, and
                ' any incident number is taken from the rest of the packet.
                If newFateCode.Equals(MagicFateCode, StringComparison.OrdinalIgnoreCase) Then
                    'Fate reported by VaultR (mechanical)
                    'Process Incident fate that may have come in on same packet
                    If packet.Length > 12 Then
                        ' CreateIncident uses its own context and its own Try, so a failure there
                        ' does not stop the drug update.
                        incidentNumber = HexToString(packet.Substring(14))
                        CreateIncident(incidentNumber, _narcUsername)
                    End If
                    drugRecord.Active = False
                    ' incidentNumber stays empty when the packet has nothing after the fate codes.
                    drugRecord.IncidentNumber = incidentNumber
                    drugRecord.ModifyBy = _narcUsername
                    drugRecord.ModifyDate = Now
                    drugRecord.ReasonInactive = fateRecord.Description
                Else
                    ' Only these three descriptions also write a lock status row.
                    If fateRecord.Description = "Broken" OrElse fateRecord.Description = "Expired" OrElse fateRecord.Description = "Lost" Then
                        InsertNarcLockStatus(lsn, inventoryRecord.TagNumber, narcAbsentFateStatus, fateRecord.Description, [date])
                    End If
                    ' The drug stays active only when the description equals the transfer status
                    ' constant, and every other fate deactivates it.
                    drugRecord.Active = (fateRecord.Description = StatusNarcTranser)
                    drugRecord.ModifyBy = _narcUsername
                    drugRecord.ModifyDate = Now
                    drugRecord.ReasonInactive = fateRecord.Description
                End If

                ' SaveChanges commits the inventory and drug edits together. The logs below run
                ' only if it succeeds, because an exception skips them.
                inventoryRecord.FateCode = newFateCode
                context.SaveChanges()
                InsertNarcLog(inventoryRecord.TagNumber, incidentNumber, [date], lsn, narcAbsentFateStatus,
                                  inventoryRecord.Lock.LockName)


                ' "1B*" makes InsertEntryLog take the user, access type and PIN from the narc
                ' fields. The status argument is an expression, so any change InsertEntryLog makes
                ' to it ByRef is discarded.
                InsertEntryLog("1B*", _narcAccessCodeUsed, "", "", [date], lsn, sessionId,
                                   (inventoryRecord.TagNumber & " " & narcAbsentFateStatus), 16, inventoryRecord.TagNumber)

            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the incident if it is new. If it already exists, the method updates its modify
    ''' fields and sets Deleted back to False. It commits in its own context, separate from the
    ''' caller's.
    ''' </summary>
    Private Sub CreateIncident(incidentNumber As String, username As String)
        Try
            Using context As New ContextSql()
                Dim existingIncident As Incident = context.Incidents.FirstOrDefault(Function(e) e.IncidentNumber = incidentNumber)
                If existingIncident Is Nothing Then
                    context.Incidents.Add(New Incident() With {
                            .Details = "",
                            .IncidentNumber = incidentNumber,
                            .IncidentDate = Now,
                            .AddBy = username,
                            .AddDate = Now,
                            .ModifyBy = username,
                            .ModifyDate = Now
                        })
                Else
                    existingIncident.ModifyBy = username
                    existingIncident.ModifyDate = Now
                    existingIncident.Deleted = False
                End If
                context.SaveChanges()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

#Region "Fcu_Users in Un-secured DB"

    ''' <summary>
    ''' Short facility-code fields are tolerated only for the HidCorporate1000FC35 format.
    ''' </summary>
    Private Function GetFacilityCodeFromMaskedBinary(cardType As ProxCardType, sBinary As String) As Integer
        Return GetIntegerFromMaskedBinary(cardType.Mask.FCStartBit, cardType.Mask.FCLength, sBinary,
            cardType.CardFormat = ProxCardFormat.HidCorporate1000FC35)
    End Function

    Private Function GetCardNumFromMaskedBinary(mask As ProxCardMask, sBinary As String) As Integer
        Return GetIntegerFromMaskedBinary(mask.CardNumStartBit, mask.CardNumLength, sBinary)
    End Function

    ''' <summary>
    ''' bitStart is measured from the right-hand end of the string. For example, "110101" with
    ''' bitStart 1 and bitLen 3 takes Substring(2, 3), which is "010" and gives 2. The function
    ''' returns 0 when the field does not fit or parsing fails, and callers treat 0 as "no value".
    ''' </summary>
    Private Function GetIntegerFromMaskedBinary(bitStart As Short, bitLen As Short, binary As String,
        Optional shortFcOk As Boolean = False) As Integer
        Try
            If shortFcOk Then
                ' In tolerant mode, a string that reaches past bitStart but not the full field
                ' returns only the bits present. For example, length 10, bitStart 6 and bitLen 8
                ' gives LenToGet 4, which takes the leading 4 bits.
                If binary.Length > bitStart Then
                    Dim LenToGet As Short
                    If binary.Length - bitStart > bitLen Then
                        LenToGet = bitLen
                    Else
                        LenToGet = CShort(binary.Length - bitStart)
                    End If
                    Return Convert.ToInt32(
                        binary.Substring(binary.Length - (bitStart + LenToGet), LenToGet), 2)
                End If
            ElseIf binary.Length >= bitStart + bitLen Then
                ' In strict mode, the whole field must lie inside the string, or the result is 0.
                Return Convert.ToInt32(binary.Substring(binary.Length - (bitStart + bitLen), bitLen), 2)
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Every format except Cdp1 is treated as readable by a standard prox reader.
    ''' </summary>
    Private Function IsStdProxReaderCompatible(format As ProxCardFormat) As Boolean
        Return Not (format = ProxCardFormat.Cdp1)
    End Function

    ''' <summary>
    ''' Three formats are excluded from iClass readers and the rest are allowed.
    ''' </summary>
    Private Function IsIClassProxReaderCompat(format As ProxCardFormat) As Boolean
        Return Not (format = ProxCardFormat.DefaultIdsComplex OrElse
                    format = ProxCardFormat.DefaultIdsSimple OrElse
                    format = ProxCardFormat.HidDirect)
    End Function

    ''' <summary>
    ''' Does a linear search on the encrypted credential. zCreds is only appended to in this code
    ''' and never cleared, so this check stops the same credential being added twice across calls.
    ''' </summary>
    Private Function ZcredAlreadyInStruct(zCred As String, format As FcUserCredFormat) As Boolean
        For Each t As zCredToTest In format.zCreds
            If t.FCUzCred = zCred Then
                Return True
            End If
        Next

        Return False
    End Function

    ' Code has been adapted to support FC User checks in the SecureDB
    ' and is used to accurately identify FCUsers in the EntryLog history.
    Private Sub AddCredsToFcuformat(binaryString As String, credFormat As FcUserCredFormat)
        ' For each card type with a nonzero facility code, builds an encrypted "FC" credential for
        ' each compatible reader type. One card type can therefore add two entries, and each entry
        ' keeps its facility code and mask for matching later.
        Dim facilityCode As Integer
        Dim tempCred As String
        Try
            For Each cardType As ProxCardType In credFormat.ProxCardTypes
                facilityCode = GetFacilityCodeFromMaskedBinary(cardType, binaryString)
                If facilityCode > 0 Then
                    ' This is a valid facility code, so it's probably correct.
                    ' Only define zCreds for Std prox chips, if it is compatible with the type.
                    ' Only define zCreds for iClass chips if it is compatible with the type.
                    If IsStdProxReaderCompatible(cardType.CardFormat) Then
                        tempCred = _lvc.EncryptCredType(
                            _lvu.GenerateFcuProxcode(facilityCode.ToString, cardType.CardFormat,
                                ProxReaderType.StdProx), "FC")
                        If Not ZcredAlreadyInStruct(tempCred, credFormat) Then credFormat.zCreds.Add(New zCredToTest _
                        With {.facilityCode = facilityCode, .FCUzCred = tempCred, .theMask = cardType.Mask})
                    End If

                    If IsIClassProxReaderCompat(cardType.CardFormat) Then
                        tempCred = _lvc.EncryptCredType(
                            _lvu.GenerateFcuProxcode(facilityCode.ToString, cardType.CardFormat,
                                ProxReaderType.IClass), "FC")
                        If Not ZcredAlreadyInStruct(tempCred, credFormat) Then credFormat.zCreds.Add(New zCredToTest _
                        With {.facilityCode = facilityCode, .FCUzCred = tempCred, .theMask = cardType.Mask})
                    End If
                End If
            Next
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Results come back through the ByRef parameters. The order of checks is: non-"z" input, then
    ''' key override, then the normal PIN lookup, then the facility-code fallback, which is tried
    ''' only for AC/FD types when the database has FC users.
    ''' </summary>
    Public Sub SetUserDetails(zCred As String, ByRef name As String, ByRef type As String, ByRef pin As String)
        ' Gets a PIN and tries to convert it to a name of an actual user in the system. Also returns the credential type.

        ' ---- Setup for PinToBinaryFromNarcAddedAudit
        Dim pinASCII As String
        Dim pinBinary As String
        Dim facilityCode As Integer
        ' ---- Setup for PinToBinaryFromNarcAddedAudit


        Try
            ' On this early exit, type and pin keep whatever values the caller passed in.
            If String.IsNullOrEmpty(zCred) OrElse zCred.Substring(0, 1) <> "z" Then
                name = "User Not Supplied"
                Exit Sub
            End If

            If zCred = MagicKeyOverride Then
                name = "Key Override"
                type = "Key"
                pin = zCred
                Exit Sub
            End If

            pin = zCred
            type = LvuUtility.GetCredTypeFromPin(pin)
            name = GetUserNameFromPinLvu(pin) ' Try the normal way of getting a user
            If name <> "" Then Exit Sub

            If _dbHasFcUsers AndAlso (type = "AC" OrElse
                                      type = "FD") Then

                ' Start FC User smarts

                pinASCII = _lvc.DecryptCred(pin)
                Try
                    ' The decrypted credential is read as octal and rewritten in base 2; for
                    ' example, "17" becomes 15, which is "1111". Non-octal text or overflow is
                    ' reported as "User Not Found".
                    pinBinary = Convert.ToString(Convert.ToInt64(pinASCII, 8), 2)
                Catch ex As Exception
                    name = "User Not Found"
                    Xlog("NOTE: In SetUserDetails- Skipped FCU check on Std 48-bit card for PIN: " & pin)
                    Exit Sub
                End Try

                ' Remove leading zeros that may get lopped off in real life usage
                pinBinary = pinBinary.TrimStart(New [Char]() {"0"c}) ' remove leading Zeros.

                ' Only the first format that lists the card's bit length is searched. The loops
                ' stop after that format even if no user matched.
                Dim bitLenFound As Boolean = False

                ' Create necessary credentials in list for User pins of the same bit length.
                For Each credFormat As FcUserCredFormat In FCUserCredFormats
                    For Each i As Integer In credFormat.BitLengths
                        If i = pinBinary.Length Then
                            bitLenFound = True
                            AddCredsToFcuformat(pinBinary, credFormat)
                            Dim userCardNumFound As Boolean = False

                            For Each credToTest As zCredToTest In credFormat.zCreds
                                '  For each facility code we found...
                                For Each cardType As ProxCardType In credFormat.ProxCardTypes
                                    ' The facility code is re-extracted for each card type, and a
                                    ' credential counts only if its stored code equals the
                                    ' extracted one.
                                    facilityCode = GetFacilityCodeFromMaskedBinary(cardType, pinBinary)
                                    ' If the facility code in our credential is the same as the one we just checked, do the rest
                                    If credToTest.facilityCode = facilityCode Then
                                        name = GetUserNameFromPinLvu(credToTest.FCUzCred)
                                        ' Continue For moves on to the next card type, and name
                                        ' stays empty.
                                        If name = "" Then Continue For

                                        ' A user with a matching facility code was found.
                                        userCardNumFound = True
                                        type = "FC"
                                        ' The card number is read with the mask stored on the
                                        ' matching credential, giving text like "<user> Card#
                                        ' 1234".
                                        name = name & " Card# " & CStr(GetCardNumFromMaskedBinary(credToTest.theMask, pinBinary))
                                        Exit For
                                    End If
                                Next
                                ' If we found what we were looking for, stop searching.
                                If userCardNumFound Then Exit For
                            Next
                        End If
                        ' If we found what we were looking for, stop searching.
                        If bitLenFound Then Exit For
                    Next
                    ' If we found what we were looking for, stop searching.
                    If bitLenFound Then Exit For
                Next


                ' End FC User smarts


            End If

            ' Any path that did not find a name ends with this placeholder.
            If name = "" Then
                name = "User Not Found"
            End If

        Catch ex As Exception
            ' On an unexpected error, all three outputs are reset so the log row still has values.
            name = "User Not Determined"
            type = "NA"
            pin = zCred
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works out the user, access type and PIN from the log status code, adjusts status for some
    ''' codes, and inserts one EntryLog row. status is ByRef, so callers see the edited text. The
    ''' function returns False on any exception.
    ''' </summary>
    Private Function InsertEntryLog(logStatus As String, zCred As String, more As String, target As String,
        logRec As Date, lsn As String, sessionId As String, ByRef status As String, type As Byte,
        Optional extra As String = "") As Boolean

        Try
            Dim sUser As String = NA
            Dim sPin As String = NA
            Dim sTypeAccess As String = NA
            Dim sTarget As String = ""
            Dim sSqlCmd As String
            Dim logDateTime As String = logRec.ToString(Db.UnambigDbDateformat)

            ' Network events keep the NA user and PIN.
            If logStatus = "0A" OrElse logStatus = "09" Then
                sTypeAccess = "NETWORK"

            ElseIf logStatus = "1B" OrElse logStatus = "1B*" Then
                ' Access Code supplied when responding to Safe request to agree to take possession of Narc
                sUser = _narcUsername
                sTypeAccess = _narcTypeOfAccess
                sPin = _narcAccessCodeUsed

            ElseIf zCred <> "" AndAlso logStatus <> "01" Then
                ' Codes are compared as strings, so codes such as "9E" or "A1" count as at or
                ' above "40".
                If logStatus >= "40" OrElse
                   logStatus = "1D" OrElse
                   Left(more, 1) = "4" Then
                    ' A "07" event can only get here when more starts with "4". Its user is
                    ' resolved only when the second character of more is not "0".
                    If logStatus <> "07" OrElse Mid(more, 2, 1) <> "0" Then
                        If zCred = MagicKeyOverride Then
                            ' Key Override
                            If logStatus = "11" OrElse logStatus = "91" Then
                                ' Key override was used to switch to setup mode
                                sTypeAccess = "SETUPMODE"
                            Else
                                sUser = "Key Override"
                                sTypeAccess = "Key"
                            End If
                        Else
                            SetUserDetails(zCred, sUser, sTypeAccess, sPin)
                        End If
                    End If
                End If
            End If

            ' For "9E", status becomes the acting user, then the original text, then the target
            ' user's name. When it contains " added user ", the slot is appended unless GetSlot
            ' returns 99999.
            If logStatus = "9E" Then
                ' pin added, find name and get slot of added user
                sTarget = GetUserNameFromPinLvu(target)
                If sTarget = "" Then sTarget = "unknown"
                status = sUser & status & sTarget

                ' get slot
                If sTarget <> "unknown" AndAlso InStr(1, status, " added user ") > 0 Then
                    sTarget = GetSlot(lsn, sTarget)
                    If sTarget <> 99999.ToString Then
                        status = status & " to slot " & sTarget
                    End If
                End If
            End If

            ' The kept text is 188 characters plus 11 for "(truncated)", so a 250-character status
            ' is stored as 199 characters.
            If status.Length > 200 Then
                status = status.Substring(0, 188) & "(truncated)"
            End If

            ' Pushbutton events reuse the user remembered from the most recent "85" or "90" entry.
            If logStatus = "05" Or logStatus = "10" Or logStatus = "12" Then
                sUser = _unameWas
                sTypeAccess = "PUSHBUTTON"
            ElseIf logStatus = "01" Then
                If InStr(1, status, "Key") > 0 Then
                    sTypeAccess = "Key"
                    sUser = "Unknown"
                End If
            Else
                ' Type bit 4 turns a setup-mode entry into BARCODE.
                sTypeAccess = GetCredTypeDescription(sTypeAccess)
                If sTypeAccess = "SETUPMODE" Then
                    If (type And 4) <> 0 Then
                        sTypeAccess = "BARCODE"
                    End If
                End If
            End If

            ' if user was entered into setupmode, do not check it's a user or not
            If sTypeAccess = "SETUPMODE" Then
                ' Setup-mode entries never carry a user name.
                sUser = "Unknown"
            End If

            If logStatus = "85" Or logStatus = "90" Then
                ' This remembers the user for later pushbutton events, so log order matters.
                _unameWas = sUser
            End If

            ' Every value is passed through SqlText before being placed in the statement text. The
            ' date and time columns both receive the same formatted string.
            sSqlCmd = "INSERT INTO EntryLog (SessionID,LockSN,AccessCodeUsed," &
                      "TypeOfAccess,UserName,Status,ExtraData,StatusCode,DateOfEntry,TimeofEntry) " &
                      $"VALUES ('{SqlText(sessionId)}','{SqlText(lsn)}','{SqlText(sPin)}','{SqlText(sTypeAccess)}'," &
                      $"'{SqlText(sUser)}','{SqlText(status)}','{SqlText(extra)}','{SqlText(logStatus)}','{SqlText(logDateTime)}','{SqlText(logDateTime)}')"

            Db.ExecuteSqlNonQuery(sSqlCmd)

        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string, and each single quote is doubled, so "it's" becomes
    ''' "it''s".
    ''' </summary>
    Private Function SqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Codes shorter than three characters are mapped, and unknown short codes return NA. Longer
    ''' strings such as "SETUPMODE" or "Key" are returned unchanged.
    ''' </summary>
    Private Function GetCredTypeDescription(code As String) As String
        If code.Length < 3 Then
            If code = "EA" Then
                Return "PUSHBUTTON"
            ElseIf code = "AC" OrElse code = "FD" Then
                Return "PROXCARD"
            ElseIf code = "FC" Then
                Return "FC USER"
            ElseIf code = "AB" Then
                Return "MAGSTRIPE"
            ElseIf code = "EB" Then
                Return "SETUPMODE"
            End If
            Return NA
        Else
            Return code
        End If
    End Function
#End Region


End Module
