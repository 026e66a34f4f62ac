''' <summary>Server-wide state shared with LockView's update runner.</summary>
Friend Module extensions
    ''' <summary>True while an update from all locks (lockViewUpdate /a) is running.</summary>
    Public updaterBusy As Boolean

    ''' <summary>Queues a call on the control's thread and returns at once.</summary>
    <Runtime.CompilerServices.Extension>
    Public Sub BeginQInvoke(ctl As Control, m As MethodInvoker)
        ctl.BeginInvoke(m)
    End Sub
End Module

''' <summary>Page kinds of a classic lock's memory image (clsMemLock).</summary>
Friend Module memLockPageKinds
    ''' <summary>Page types from here up are free (erased) pages.</summary>
    Public Const plPageEMPTY As Integer = &HFE
    ''' <summary>A page not (yet) read from the lock.</summary>
    Public Const plPageERR As Integer = &HFD
    ''' <summary>No page found.</summary>
    Public Const plNowhere As Integer = -1
End Module

''' <summary>The firmware code that a classic lock's manual upload sends.</summary>
Friend Module firmwareStore
    ''' <summary>
    ''' The newest code (the whole .cxf text) of a hardware type that LockView's firmware manager
    ''' stored for all locks in lsFirmware, and its RevDate; Nothing when there is none. Rows
    ''' aimed at one lock or halted are passed over, as the firmware manager reads them.
    ''' </summary>
    Public Function get_cxf_from_database(fwType As String, source As String, ByRef timeStamp As DateTime) As String
        Using db As jsql = newJSQL(ConnectString2)
            db.startCommand("SELECT TOP 1 Code, RevDate FROM lsFirmware WHERE ApplyTo='' AND Hardware=@@Hardware ORDER BY RevDate DESC")
            db.addParam("@@Hardware", fwType)
            Using r As IDataReader = db.doReader()
                If Not r.Read() Then Return Nothing
                timeStamp = CDate(r(1))
                Return CStr(r(0))
            End Using
        End Using
    End Function

    Public Function load_cxf_file(code As String) As Byte()
        Throw New jxDataErr("Firmware file format is not in the files")
    End Function
End Module

''' <summary>Reminder times and display segments of a classic lock's user messages.</summary>
Friend Module modTimeConvert
    Public Function ReminderTimeTextToBin(st As String) As String
        Throw New jxDataErr("Reminder time format is not in the files")
    End Function
    Public Function ReminderTimeBinToText(st As String) As String
        Throw New jxDataErr("Reminder time format is not in the files")
    End Function
End Module

Friend Module modSegConvert
    Public Function makeSegs(st As String) As String
        Throw New jxDataErr("Display segment format is not in the files")
    End Function
End Module
