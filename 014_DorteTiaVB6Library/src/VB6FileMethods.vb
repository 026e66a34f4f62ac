Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization

Public Module VB6FileMethods

    ''' <summary>
    ''' Per-file state kept alongside the runtime's own. Mode holds the mode the caller asked for,
    ''' so it stays Random even though the runtime opened the file as Binary. EOFSeek is -1 when no
    ''' EOF position has been recorded, Long.MaxValue after a read past the end, and otherwise the
    ''' Seek position first seen at EOF.
    ''' </summary>
    Private Structure OpenFileInfo
        Dim IsOpen As Boolean
        '
        Dim Mode As OpenMode
        Dim RecordLength As Integer
        Dim EOFSeek As Long
    End Structure
    ''' <summary>
    ''' The table below has 256 entries. Index 0 is never used, because CheckFileNumber rejects it.
    ''' </summary>
    Private Const MAXFILENUMBER As Integer = 255
    '
    Private OpenFileInfos(MAXFILENUMBER) As OpenFileInfo
    ''' <summary>
    ''' Greater than zero while a structure, or an array written item by item, is being transferred.
    ''' While it is raised, record alignment and DBCS reading are skipped, and strings default to
    ''' length-prefixed. It is a module-wide field, like the fields below.
    ''' </summary>
    Private StructureNestLevel As Integer = 0
    '
    'help classes and structures
    Private Structure StringUDT
        ''' <summary>
        ''' Wrapper used only by FilePut6 so that a lone string is written with the runtime's
        ''' structure layout, which includes a length prefix.
        ''' </summary>
        Public value As String
    End Structure
    '
    'support variables and properties for Input methods
    Private usCulture As CultureInfo = New CultureInfo("en-US")
    ''' <summary>
    ''' Matches a leading number with an optional sign, fraction and exponent, and allows E or D as
    ''' the exponent letter. For example, "12.5kg" yields "12.5". A digit is required before the
    ''' point, so ".5" does not match.
    ''' </summary>
    Private reNumber As Regex = New Regex("^\s*[+-]?\d+(\.\d+)?([EDed][+-]?\d+)?")

    '********************************************************************************
    'File opening and closing
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileOpen6(fileNumber%, fileName$, mode As OpenMode, Optional access As OpenAccess = OpenAccess.Default, _
            Optional share As OpenShare = OpenShare.Default, Optional RecordLength% = -1)

        ' Only the range is checked here, because the slot must not be open yet.
        CheckFileNumber(fileNumber, False)
        If OpenFileInfos(fileNumber).IsOpen Then
            '"File already open" error
            Err.Raise(55, Nothing, "File already open")
        End If
        fileName = VB6Support.FixNullString0(fileName)
        'VB6 replaces Random with Binary, has no specific Append access and ignores lock
        Dim realMode As OpenMode = Functions.IIF(mode <> OpenMode.Random, mode, OpenMode.Binary)
        ' The share argument is not forwarded. Every file is opened Shared, and locking is left to
        ' FileLock6 and FileUnlock6.
        FileSystem.FileOpen(fileNumber, fileName, realMode, access, OpenShare.Shared, RecordLength)
        '
        'save the open info if successful (otherwise an exception is raised)
        OpenFileInfos(fileNumber).IsOpen = True
        OpenFileInfos(fileNumber).Mode = mode
        OpenFileInfos(fileNumber).RecordLength = RecordLength
        ' -1 means no EOF position has been recorded yet for this file.
        OpenFileInfos(fileNumber).EOFSeek = -1
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileClose6(ParamArray fileNumbers%())
        Dim i As Integer

        'close all files if no argument is specified
        If fileNumbers Is Nothing OrElse fileNumbers.Length = 0 Then
            ' This gives 256 entries, and index 0 stays 0. Slot 0 is never marked open, so the
            ' loop simply skips it.
            ReDim fileNumbers(0 To 255)
            For i = 1 To MAXFILENUMBER: fileNumbers(i) = i: Next
        End If
        For Each fileNumber% In fileNumbers
            'close only the files that are open and reset their open info
            If OpenFileInfos(fileNumber).IsOpen Then
                FileSystem.FileClose(fileNumber)
                ' Resetting the slot also sets EOFSeek to 0. FileOpen6 sets it back to -1 on the
                ' next open.
                OpenFileInfos(fileNumber) = Nothing
            End If
        Next
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FreeFile6(Optional rangeNumber% = 0) As Integer
        ' Only the default range is supported. Any other value raises ArgumentException.
        If rangeNumber <> 0 Then
            Throw New ArgumentException()
        End If
        ' Returns the lowest free number according to this module's table alone. Files opened
        ' directly through FileSystem are not seen.
        For i As Integer = 1 To MAXFILENUMBER
            If Not OpenFileInfos(i).IsOpen Then Return i
        Next
        'if no space could be found, raise the error
        VB6Errors.TooManyFiles(Nothing)
    End Function

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileReset6()
        FileSystem.Reset()
        ' Replaces the whole table with a fresh one, so every slot reads as closed, matching the
        ' runtime Reset above.
        ReDim OpenFileInfos(0 To 255)
    End Sub

    '********************************************************************************
    'Helper low-level methods
    '********************************************************************************
    '
    Private Function CheckFileNumber(fileNumber As Integer, Optional checkIsopen As Boolean = True) As Boolean
        ' Valid numbers are 1 to 255. Both an out-of-range number and a file that is not open
        ' raise error 52. The function otherwise always returns True.
        If fileNumber < 1 OrElse fileNumber > MAXFILENUMBER Then
            Err.Raise(52, Nothing, "Bad file name or number")
        ElseIf checkIsopen AndAlso Not OpenFileInfos(fileNumber).IsOpen Then
            Err.Raise(52, Nothing, "Bad file name or number")
        End If
        Return True
    End Function
    '
    Private Sub AlignToRecordBoundary(fileNumber%, ByRef recordNumber As Long)
        ' Applies only to Random files. A recordNumber of 0 or more seeks to the start of that
        ' 1-based record. A negative one moves a position that is inside a record forward to the
        ' next record boundary. The file is open as Binary at runtime, so recordNumber is then
        ' reset to -1 so that the runtime reads at the aligned position instead of treating the
        ' number as a byte offset.
        CheckFileNumber(fileNumber)
        '
        If OpenFileInfos(fileNumber).Mode = OpenMode.Random Then
            'Fixed-length records, if file is opened in Random mode. Don't adjust
            'the Position property if we are inside a Structure.
            If StructureNestLevel > 0 Then Exit Sub
            '
            Dim loc As Long, length As Integer, position As Long
            length = GetRecordLength(fileNumber)
            ' Seek is 1-based, so 1 is subtracted to get a 0-based offset that the Mod and \
            ' arithmetic can use.
            position = FileSystem.Seek(fileNumber) - 1
            loc = position
            If recordNumber >= 0 Then
                'normal case
                loc = length * (recordNumber - 1)
            ElseIf position Mod length <> 0 Then
                'VB6 quirkness
                loc = (position \ length + 1) * length
            End If
            If loc <> position Then
                FileSystem.Seek(fileNumber, loc + 1)
            End If
            'VB6 quirkness verified on strings but not on other datatypes
            recordNumber = -1
        End If
    End Sub
    '
    Private Function IsFixedLengthString(fileNumber%, stringIsFixedLength As Object) As Boolean
        ' An explicit argument wins, and anything that is not the Boolean False counts as
        ' fixed-length, including a numeric 0. When it is Nothing, Random files and fields inside
        ' a structure default to length-prefixed strings, and top-level Binary access defaults to
        ' fixed.
        If stringIsFixedLength IsNot Nothing Then
            Return Not stringIsFixedLength.Equals(False)
        ElseIf FileAttr6(fileNumber) = OpenMode.Random OrElse StructureNestLevel > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    '
    Friend Sub FileGetDBCString(fileNumber%, ByRef value$, Optional recordNumber& = -1)
        If String.IsNullOrEmpty(value) Then Exit Sub
        'read char by char to see if it's a lead byte
        Dim sb As New Text.StringBuilder
        Dim temp$
        For i As Integer = 1 To value.Length
            temp = Space(1)
            FileSystem.FileGet(fileNumber, temp, recordNumber, False)
            Dim bytes() As Byte = Encoding.Default.GetBytes(temp)
            If APIWrappers.IsDBCSLeadingByte(bytes(0)) Then
                temp = Space(2)
                FileSeek6(fileNumber, FileSeek6(fileNumber) - 1)
                FileSystem.FileGet(fileNumber, temp, recordNumber, True)
            End If
            sb.Append(temp)
        Next
        ' Replaces value with the characters gathered, so its length stays the same as the buffer
        ' passed in.
        value = sb.ToString
    End Sub

    'Read one or more items from a binary or random-access file.
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(fileNumber%, ByRef value$, Optional recordNumber As Long = -1, Optional stringIsFixedLength As Object = Nothing)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        'no-op if we are past EOF
        If FileSeek6(fileNumber) > LOF6(fileNumber) Then
            'empty the string and exit
            value = ""
            Exit Sub
        End If
        'make sure that we have a valid string
        value = Functions.FixNullString(value)
        'this is the largest byte array that can be read; pad string if necessary
        Dim length As Int16
        ' Variable-length strings are stored with a 2-byte Int16 length prefix. For example, 05 00
        ' followed by five characters gives a 5-character buffer, and the read below then fills
        ' exactly that many characters.
        If Not IsFixedLengthString(fileNumber, stringIsFixedLength) Then
            FileSystem.FileGet(fileNumber, length, -1)
            value = New String(" "c, CInt(length))
        End If
        'Read the file handling DBCS if necessary
        If VB6Config.DBCSSupport AndAlso StructureNestLevel = 0 Then
            FileGetDBCString(fileNumber, value, recordNumber)
        Else
            ' Passing True reads exactly value.Length characters with no prefix, so the length of
            ' the incoming buffer decides how much is consumed.
            FileSystem.FileGet(fileNumber, value, recordNumber, True)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(fileNumber%, ByRef value As Object, Optional recordNumber As Long = -1, _
            Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        If value Is Nothing Then
            Throw New ArgumentException("Value can't be null")
        End If
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        'get the variable type
        Dim valueType As Type = value.GetType()
        '
        If CheckFileEOF(fileNumber) Then
            'return the default value for built-in types
            value = Functions.GetDefaultValue(valueType, value)
            Exit Sub
        End If
        '
        'read depending on variable type
        If valueType Is GetType(Boolean) Then
            Dim temp As Boolean
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Byte) Then
            Dim temp As Byte
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Char) Then
            Dim temp As Char
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Short) Then
            Dim temp As Short
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Integer) OrElse valueType.IsEnum Then
            Dim temp As Integer
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Long) Then
            Dim temp As Long
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Single) Then
            Dim temp As Single
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Double) Then
            Dim temp As Double
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Decimal) Then
            Dim temp As Decimal
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = temp
            '
        ElseIf valueType Is GetType(Date) Then
            ' Dates are stored as an 8-byte Double and converted by DoubleToDate6. FilePut6 writes
            ' them through DateToDouble6.
            Dim temp As Double
            FileSystem.FileGet(fileNumber, temp, recordNumber)
            value = VB6Support.DoubleToDate6(temp)
            '
        ElseIf valueType Is GetType(String) Then
            Dim temp As String = Functions.IIF(value Is Nothing, "", CStr(value))
            FileSystem.FileGet(fileNumber, temp, recordNumber, arrayIsDynamic OrElse stringIsFixedLength)
            value = temp
        ElseIf valueType Is GetType(Object) Then
            FileSystem.FileGetObject(fileNumber, value, recordNumber)
            'check VB6FixedString instances
        ElseIf TypeOf value Is IVB6FixedString Then
            Dim tempFs As IVB6FixedString = DirectCast(value, IVB6FixedString)
            FileSystem.FileGet(fileNumber, tempFs.Value, recordNumber, True)
            '
        ElseIf valueType Is GetType(VB6Variant) Then
            Dim v6 As VB6Variant = CType(value, VB6Variant)
            FileSystem.FileGetObject(fileNumber, v6.Value, recordNumber)
            '
        ElseIf valueType.IsArray Then
            '
            Dim arr As Array = CType(value, Array)
            If arr.Rank = 1 Then
                'check whether it's an array of fixed string
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0))
                ' Only the first element is inspected to choose item-by-item reading. An array
                ' whose first element is Nothing goes to the bulk runtime read.
                If TypeOf item Is IVB6FixedString OrElse TypeOf item Is IVB6FileGetPut Then
                    'process it
                    StructureNestLevel += 1
                    Try
                        For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            item = arr.GetValue(i)
                            FileGet6(fileNumber, item, -1, False, True)
                            arr.SetValue(item, i)
                        Next
                    Finally
                        StructureNestLevel -= 1
                    End Try
                Else
                    'differentiate the case of arrays of strings or of dynamic arrays
                    If FileSystem.FileAttr(fileNumber) = OpenMode.Binary AndAlso stringIsFixedLength Then
                        arrayIsDynamic = False
                    End If
                    FileSystem.FileGet(fileNumber, arr, recordNumber, arrayIsDynamic, stringIsFixedLength)
                End If
            ElseIf arr.Rank = 2 Then
                'check whether it's an array of fixed string
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0), arr.GetLowerBound(1))
                If TypeOf item Is IVB6FixedString OrElse TypeOf item Is IVB6FileGetPut Then
                    'process it
                    For col As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                        For row As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            item = arr.GetValue(row, col)
                            FileGet6(fileNumber, item, -1, False, True)
                            arr.SetValue(item, row, col)
                        Next
                    Next
                Else
                    ' Only Random files with dynamic arrays use the reshaped layout. This mirrors
                    ' the write side in FilePut6.
                    If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
                        FileSystem.FileGet(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                    Else
                        FileSystem.FileGet(fileNumber, arr, recordNumber, arrayIsDynamic, stringIsFixedLength)
                        arr = SpecialTransposedArray(arr)
                    End If
                End If
            Else
                'dynamic arrays with rank >= 3 can't be read from Random files
                If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
                    FileSystem.FileGet(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                Else
                    Throw New ArgumentException("Unable to read 3-dim arrays in Random files.")
                End If
            End If
            '
            'assign the final array to the extended array
            value = arr
            '
        ElseIf Functions.IsUdtTypeRequiringGetPut(valueType) Then
            'read structures across record boundaries; we must assign explicitly
            'the recordNumber (at least for dynamically allocated strings)
            If recordNumber >= 0 Then
                Dim position As Long = recordNumber
                If OpenFileInfos(fileNumber).Mode = OpenMode.Random Then
                    position = (recordNumber - 1) * Marshal.SizeOf(value) + 1
                End If
                FileSeek6(fileNumber, position)
            End If
            'invoke the custom routine
            Try
                'increment the structure nested level
                StructureNestLevel += 1
                Dim vbStruct As IVB6FileGetPut = DirectCast(value, IVB6FileGetPut)
                value = vbStruct.Read(fileNumber, recordNumber, arrayIsDynamic, stringIsFixedLength)
            Finally
                StructureNestLevel -= 1
            End Try
            '
        ElseIf valueType.IsValueType Then
            'if we get here we have a non-writeable type (e.g. a non-converted struct)
            'note that a EndOfStreamException is automatically thrown if trying to read
            'structures past EOF
            Throw New ArgumentException("Unable to read structures that don't implement the IVB6FileGetPut interface")
        End If
    End Sub

    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(Of T)(fileNumber%, ByRef value() As T, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If arrayIsDynamic Then
            ' The header is read before the Nothing check, so a caller can pass Nothing and get an
            ' array sized from the file.
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'is this a UDT that requires Get/Put?
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            ' The first element's IVB6FileGetPut Read is called once for every element, and each
            ' result is stored. value(0) must therefore already hold an instance.
            Dim vbStruct As IVB6FileGetPut = value(0)
            For row As Integer = 0 To value.GetUpperBound(0)
                value(row) = CType(vbStruct.Read(fileNumber, recordNumber, False, False), T)
            Next
            'a special case: if it is a fixed-length string we must read it element by element
            'since String will be null padded, not blank padded
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For row As Integer = 0 To value.GetUpperBound(0)
                ' Ensures the element exists and has its declared length before .Value is filled.
                Functions.CreateInitializeUDT(value(row), False)
                With CType(value(row), IVB6FixedString)
                    ' Passing True reads exactly the declared length of each element, with no
                    ' prefix.
                    FileSystem.FileGet(fileNumber, .Value, -1, True)
                End With
            Next
        Else
            Try
                'we don't assign recordNumber = -1 because subsequent Get calls must
                'proceed back-to-back, according to VB6
                FileSystem.FileGet(fileNumber, value, -1, False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' convert it to an EndOfStreamException
                Throw New System.IO.EndOfStreamException()
            End Try
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(Of T)(fileNumber%, ByRef value(,) As T, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If arrayIsDynamic Then
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'is this a UDT that requires Get/Put?
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            Dim vbStruct As IVB6FileGetPut = value(0, 0)
            ' Column-major order, matching the item-by-item writes in FilePut6.
            For col As Integer = 0 To value.GetUpperBound(1)
                For row As Integer = 0 To value.GetUpperBound(0)
                    value(row, col) = CType(vbStruct.Read(fileNumber, recordNumber, False, False), T)
                Next
            Next
            'a special case: if it is a fixed-length string we must read it element by element
            'since String will be null padded, not blank padded
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For col As Integer = 0 To value.GetUpperBound(1)
                For row As Integer = 0 To value.GetUpperBound(0)
                    Functions.CreateInitializeUDT(value(row, col), False)
                    With CType(value(row, col), IVB6FixedString)
                        FileSystem.FileGet(fileNumber, .Value, -1, True)
                    End With
                Next
            Next
        Else
            Try
                'we don't assign recordNumber = -1 because subsequent Get calls must
                'proceed back-to-back, according to VB6
                FileSystem.FileGet(fileNumber, value, -1, False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' convert it to an EndOfStreamException
                Throw New System.IO.EndOfStreamException()
            End Try
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(Of T)(fileNumber%, ByRef value(,,) As T, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If arrayIsDynamic Then
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'is this a UDT that requires Get/Put?
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            ' Only ranks 1 and 2 support item-by-item transfer. Higher ranks reject UDT and
            ' fixed-string elements outright.
            Throw New ArgumentException("File I/O with UDT arrays with rank > 2 isn't supported")
            'a special case: if it is a fixed-length string we must read it element by element
            'since String will be null padded, not blank padded
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            Throw New ArgumentException("File I/O with arrays of fixed-length strings with rank > 2 isn't supported")
        Else
            Try
                'we don't assign recordNumber = -1 because subsequent Get calls must
                'proceed back-to-back, according to VB6
                FileSystem.FileGet(fileNumber, value, -1, False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' convert it to an EndOfStreamException
                Throw New System.IO.EndOfStreamException()
            End Try
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(Of T)(fileNumber%, ByRef value(,,,) As T, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If arrayIsDynamic Then
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'is this a UDT that requires Get/Put?
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            Throw New ArgumentException("File I/O with UDT arrays with rank > 2 isn't supported")
            'a special case: if it is a fixed-length string we must read it element by element
            'since String will be null padded, not blank padded
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            Throw New ArgumentException("File I/O with arrays of fixed-length strings with rank > 2 isn't supported")
        Else
            Try
                'we don't assign recordNumber = -1 because subsequent Get calls must
                'proceed back-to-back, according to VB6
                FileSystem.FileGet(fileNumber, value, -1, False, stringIsFixedLength)
            Catch ex As ArgumentException
                ' convert it to an EndOfStreamException
                Throw New System.IO.EndOfStreamException()
            End Try
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGetFS6(fileNumber%, ByRef value() As IVB6FixedString, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional fsType As Type = Nothing)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If arrayIsDynamic Then
            FileGetArrayHeader6(fileNumber, value)
        End If
        If value Is Nothing Then Exit Sub
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'a special case: if it is a fixed-length string we must read it element by element
        'since String will be null padded, not blank padded
        For row As Integer = 0 To value.GetUpperBound(0)
            Functions.CreateInitializeUDT(value(row), False)
            FileSystem.FileGet(fileNumber, value(row).Value, -1, True)
        Next
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGet6(Of T)(fileNumber%, ByRef value As VB6Array(Of T), Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        '
        If CheckFileEOF(fileNumber) Then
            'leave the array empty
            Exit Sub
        End If
        '
        'create the read array
        If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
            FileGet6(fileNumber, value.Items, recordNumber, False, stringIsFixedLength)
        ElseIf value.Rank = 1 Then
            FileGet6(fileNumber, value.Items, recordNumber, True, stringIsFixedLength)
        ElseIf value.Rank = 2 Then
            '
            Dim arr(value.Length1 - 1, value.Length2 - 1) As T
            FileGet6(fileNumber, arr, recordNumber, True, stringIsFixedLength)
            value = VB6Array(Of T).FromArray(arr)
        Else
            Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
        End If
    End Sub

    ''' <summary>
    ''' Marks the faked EOF as a side effect, which makes EOF6 return True and, in Random mode,
    ''' makes FileSeek6 report one record further.
    ''' </summary>
    Private Function CheckFileEOF(fileNumber As Integer) As Boolean
        If FileSystem.EOF(fileNumber) Then
            'reset the EOF faked bit and exit
            VB6FileMethods.FileSetEOF6(fileNumber)
            Return True
        Else
            Return False
        End If
    End Function

    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(fileNumber%, ByRef value$, Optional recordNumber& = -1, Optional stringIsFixedLength As Object = Nothing)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        value = Functions.FixNullString(value)
        'check if this is a fixed length or dynamic string
        Dim isFixedLength As Boolean = IsFixedLengthString(fileNumber, stringIsFixedLength)
        If Not isFixedLength Then
            ' At top level in Random mode, AlignToRecordBoundary has already set recordNumber to
            ' -1. This check can therefore fire only in Binary mode with an explicit position, or
            ' inside a structure.
            If recordNumber >= 0 Then
                Throw New ArgumentException("Writing standard strings with RecordNumber >= 0 isn't supported")
            End If
            'we write a length-prepended string using a temp UDT; note that only the
            'needed number of bytes is actually written
            Dim udt As New StringUDT
            udt.value = value
            FileSystem.FilePut(fileNumber, udt)
        Else
            'right trim DBCS strings to compensate for extra null char added at end
            If APIWrappers.IsDBCSString(value) Then
                value = RTrim(value)
            End If
            'write the string
            FileSystem.FilePut(fileNumber, value, recordNumber, isFixedLength)
        End If
    End Sub
    '
    'Write one or more items from a binary or random-access file.
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(fileNumber%, value As Object, Optional recordNumber As Long = -1, _
        Optional arrayIsDynamic As Object = False, Optional stringIsFixedLength As Boolean = False)
        '
        Dim dynamicArray As Boolean = False
        ' Accepts the Boolean True or any numeric value other than 0, so 1, -1 and "1" all mean
        ' dynamic, while "0" and False do not.
        If True.Equals(arrayIsDynamic) OrElse (IsNumeric(arrayIsDynamic) AndAlso CInt(arrayIsDynamic) <> 0) Then
            dynamicArray = True
        End If
        '
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        'VB6 raises a TypeMismatch runtime error if you pass in a null value
        'to it (but it's OK for non-built-in types)
        If value Is Nothing Then VB6Errors.TypeMismatch(Nothing)

        'get the variable type
        Dim valueType As Type = value.GetType()
        Dim valueT As Object = value
        '
        'write depending on variable type
        If valueType Is GetType(Boolean) Then
            FileSystem.FilePut(fileNumber, CBool(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Byte) Then
            FileSystem.FilePut(fileNumber, CByte(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Char) Then
            FileSystem.FilePut(fileNumber, CChar(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Short) Then
            FileSystem.FilePut(fileNumber, CShort(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Integer) OrElse valueType.IsEnum Then
            FileSystem.FilePut(fileNumber, CInt(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Long) Then
            FileSystem.FilePut(fileNumber, CLng(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Single) Then
            FileSystem.FilePut(fileNumber, CSng(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Double) Then
            FileSystem.FilePut(fileNumber, CDbl(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Decimal) Then
            FileSystem.FilePut(fileNumber, CDec(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(Date) Then
            ' Dates are written as the Double from DateToDouble6, which FileGet6 converts back
            ' with DoubleToDate6.
            FileSystem.FilePut(fileNumber, VB6Support.DateToDouble6(valueT), recordNumber)
            '
        ElseIf valueType Is GetType(String) Then
            ' The length prefix is left out when either the dynamic flag or the fixed-length flag
            ' is set.
            FileSystem.FilePut(fileNumber, Functions.FixNullString(valueT), recordNumber, dynamicArray OrElse _
                stringIsFixedLength)

        ElseIf valueType Is GetType(Object) Then
            FileSystem.FilePutObject(fileNumber, valueT, recordNumber)
            '
            'check VB6FixedString instances
        ElseIf TypeOf value Is IVB6FixedString Then
            FileSystem.FilePut(fileNumber, DirectCast(valueT, IVB6FixedString).Value, recordNumber, True)
            '
        ElseIf valueType Is GetType(VB6Variant) Then
            FileSystem.FilePutObject(fileNumber, DirectCast(valueT, VB6Variant).Value, recordNumber)
            '
        ElseIf valueType.IsArray Then
            'write an array (this is bad for 3D arrays)
            Dim arr As Array = CType(valueT, Array)
            ' A zero-length array writes nothing at all, not even a descriptor.
            If arr.Length = 0 Then
                'nothing to write
            ElseIf arr.Rank = 1 Then
                'If the array is in Binary mode, write it as is. In Random mode and for
                'Object or arrays of ValueType skip through each item in the array. This
                'is necessary to support the writing of VarLength strings.
                If FileSystem.FileAttr(fileNumber) = OpenMode.Binary AndAlso stringIsFixedLength Then
                    dynamicArray = False
                End If
                ' Only the first element decides whether items are written one by one. An array
                ' whose first element is Nothing goes to the bulk runtime write.
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0))
                Dim isFixedStringArray As Boolean = TypeOf item Is IVB6FixedString
                '
                If TypeOf item Is IVB6FileGetPut OrElse isFixedStringArray Then
                    'increment the structure nested level
                    StructureNestLevel += 1
                    Try
                        'write the array item by item
                        For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            ' Each item is written back-to-back with recordNumber -1. Items are forced
                            ' to fixed-length only when the array holds fixed strings.
                            FilePut6(fileNumber, arr.GetValue(i), -1, False, isFixedStringArray)
                        Next
                    Finally
                        StructureNestLevel -= 1
                    End Try
                Else
                    FileSystem.FilePut(fileNumber, arr, recordNumber, dynamicArray, stringIsFixedLength)
                End If
            ElseIf arr.Rank = 2 Then
                'note that when an array has rank > 1 VB6 doesn't support any
                'Object or ValueType (like Byte, Boolean, String), so there's
                'no need to check if this is an array of numbers or UDTs
                Dim item As Object = arr.GetValue(arr.GetLowerBound(0), arr.GetLowerBound(1))
                Dim isFixedStringArray As Boolean = TypeOf item Is IVB6FixedString
                '
                If TypeOf item Is IVB6FileGetPut OrElse isFixedStringArray Then
                    'increment the structure nested level
                    StructureNestLevel += 1
                    'write the array item by item
                    For col As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                        For row As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                            FilePut6(fileNumber, arr.GetValue(row, col), -1, False, isFixedStringArray)
                        Next
                    Next
                    StructureNestLevel -= 1
                Else
                    ' Random files with dynamic 2-D arrays are reshaped before the runtime write.
                    ' FileGet6 reshapes them back after the runtime read, so the two must stay
                    ' paired.
                    If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not dynamicArray Then
                        FileSystem.FilePut(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                    Else
                        arr = SpecialTransposedArray(arr)
                        FileSystem.FilePut(fileNumber, arr, recordNumber, dynamicArray, stringIsFixedLength)
                    End If
                End If
            Else
                If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not dynamicArray Then
                    FileSystem.FilePut(fileNumber, arr, recordNumber, False, stringIsFixedLength)
                Else
                    Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
                End If
            End If
            '
        ElseIf Functions.IsUdtTypeRequiringGetPut(valueType) Then
            'write structures across record boundaries; we must assign explicitly
            'the recordNumber (at least for dynamically allocated strings)
            If recordNumber >= 0 Then
                Dim position As Long = recordNumber
                If OpenFileInfos(fileNumber).Mode = OpenMode.Random Then
                    position = (recordNumber - 1) * Marshal.SizeOf(value) + 1
                End If
                FileSeek6(fileNumber, position)
            End If
            'process structures implementing IVB6FileGetPut
            Try
                'increment the structure nested level
                StructureNestLevel += 1
                Dim vbStruct As IVB6FileGetPut = DirectCast(value, IVB6FileGetPut)
                vbStruct.Write(fileNumber, recordNumber, dynamicArray, stringIsFixedLength)
            Finally
                StructureNestLevel -= 1
            End Try
            '
        ElseIf valueType.IsValueType Then
            'if we get here we have a non-writeable type (e.g. a non-converted struct)
            Throw New ArgumentException("Unable to write structures that don't implement the IVB6FileGetPut interface")
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(Of T)(fileNumber%, value() As T, Optional recordNumber& = -1, Optional arrayIsDynamic As Boolean = False, _
        Optional stringIsFixedLength As Boolean = False)
        'we have to push the file pointer past the header
        If arrayIsDynamic Then FilePutArrayHeader6(fileNumber, value)
        If value Is Nothing Then Exit Sub
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            For row As Integer = 0 To value.GetUpperBound(0)
                CType(value(row), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
            Next
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For row As Integer = 0 To value.GetUpperBound(0)
                FileSystem.FilePut(fileNumber, DirectCast(value(row), IVB6FixedString).Value, -1, True)
            Next
        Else
            ' The header, if one is needed, has already been written, so the runtime is asked not
            ' to add its own descriptor.
            FileSystem.FilePut(fileNumber, CType(value, Array), -1, False, stringIsFixedLength)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(Of T)(fileNumber%, value(,) As T, Optional recordNumber& = -1, Optional arrayIsDynamic As Boolean = False, _
        Optional stringIsFixedLength As Boolean = False)
        'we have to push the file pointer past the header
        If arrayIsDynamic Then FilePutArrayHeader6(fileNumber, value)
        If value Is Nothing Then Exit Sub
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            For col As Integer = 0 To value.GetUpperBound(1)
                For row As Integer = 0 To value.GetUpperBound(0)
                    CType(value(row, col), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                Next
            Next
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For col As Integer = 0 To value.GetUpperBound(1)
                For row As Integer = 0 To value.GetUpperBound(0)
                    FileSystem.FilePut(fileNumber, DirectCast(value(row, col), IVB6FixedString).Value, -1, True)
                Next
            Next
        Else
            FileSystem.FilePut(fileNumber, CType(value, Array), -1, False, stringIsFixedLength)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(Of T)(fileNumber%, value(,,) As T, Optional recordNumber& = -1, Optional arrayIsDynamic As Boolean = False, _
        Optional stringIsFixedLength As Boolean = False)
        'we have to push the file pointer past the header
        If arrayIsDynamic Then FilePutArrayHeader6(fileNumber, value)
        If value Is Nothing Then Exit Sub
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            For depth As Integer = 0 To value.GetUpperBound(2)
                For col As Integer = 0 To value.GetUpperBound(1)
                    For row As Integer = 0 To value.GetUpperBound(0)
                        CType(value(row, col, depth), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                    Next
                Next
            Next
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For depth As Integer = 0 To value.GetUpperBound(2)
                For col As Integer = 0 To value.GetUpperBound(1)
                    For row As Integer = 0 To value.GetUpperBound(0)
                        FileSystem.FilePut(fileNumber, DirectCast(value(row, col, depth), IVB6FixedString).Value, -1, True)
                    Next
                Next
            Next
        Else
            FileSystem.FilePut(fileNumber, CType(value, Array), -1, False, stringIsFixedLength)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(Of T)(fileNumber%, value(,,,) As T, Optional recordNumber& = -1, Optional arrayIsDynamic As Boolean = False, _
        Optional stringIsFixedLength As Boolean = False)
        'we have to push the file pointer past the header
        If arrayIsDynamic Then FilePutArrayHeader6(fileNumber, value)
        If value Is Nothing Then Exit Sub
        If Functions.IsUdtTypeRequiringGetPut(GetType(T)) Then
            For outer As Integer = 0 To value.GetUpperBound(3)
                For depth As Integer = 0 To value.GetUpperBound(2)
                    For col As Integer = 0 To value.GetUpperBound(1)
                        For row As Integer = 0 To value.GetUpperBound(0)
                            CType(value(row, col, depth, outer), IVB6FileGetPut).Write(fileNumber, recordNumber, False, False)
                        Next
                    Next
                Next
            Next
        ElseIf Functions.IsFixedStringType(GetType(T)) Then
            For outer As Integer = 0 To value.GetUpperBound(3)
                For depth As Integer = 0 To value.GetUpperBound(2)
                    For col As Integer = 0 To value.GetUpperBound(1)
                        For row As Integer = 0 To value.GetUpperBound(0)
                            FileSystem.FilePut(fileNumber, DirectCast(value(row, col, depth, outer), IVB6FixedString).Value, -1, True)
                        Next
                    Next
                Next
            Next
        Else
            FileSystem.FilePut(fileNumber, CType(value, Array), -1, False, stringIsFixedLength)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePut6(Of T)(fileNumber%, value As VB6Array(Of T), Optional recordNumber& = -1, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'ensure we are still in the current record (if any)
        AlignToRecordBoundary(fileNumber, recordNumber)
        'write the array
        If FileSystem.FileAttr(fileNumber) = OpenMode.Binary OrElse Not arrayIsDynamic Then
            'drop through
            FilePut6(fileNumber, value.Items, recordNumber, False, stringIsFixedLength)
        ElseIf value.Rank = 1 Then
            'drop through for single-dim arrays
            FilePut6(fileNumber, value.Items, recordNumber, True, stringIsFixedLength)
        ElseIf value.Rank = 2 Then
            ' Random files with dynamic 2-D VB6Array values go through the T(,) overload, which
            ' writes the header and the elements.
            Dim arr(,) As T = value.ToArray()
            FilePut6(fileNumber, arr, recordNumber, True, stringIsFixedLength)
        Else
            Throw New ArgumentException("Unable to write 3-dim arrays in Random files.")
        End If
    End Sub

    '
    'support functions
    Private Function ValueToByteArray(Of T)(value As T, Optional arrayIsDynamic As Boolean = False, _
        Optional stringIsFixedLength As Boolean = False) As Byte()
        'prepare the stream to write to (and read from)
        Dim ms As New IO.MemoryStream
        Dim bio As New IO.BinaryWriter(ms)
        Dim val As Object = value
        '
        'special case: for T = String we assign not a Nothing but an empty string
        If value Is Nothing Then
            If GetType(T) Is GetType(String) Then
                val = ""
            ElseIf GetType(T) Is GetType(Object) Then
                val = VB6VariantMethods.Empty6
            End If
        End If
        '
        'write depending on variable type
        If TypeOf val Is Boolean Then
            bio.Write(CShort(CBool(val)))
        ElseIf TypeOf val Is Byte Then
            bio.Write(CByte(val))
            '
        ElseIf TypeOf val Is Char Then
            bio.Write(CChar(val))
            '
        ElseIf TypeOf val Is Short Then
            bio.Write(CShort(val))
            '
        ElseIf TypeOf val Is Integer Then
            bio.Write(CInt(val))
            '
        ElseIf TypeOf val Is Long Then
            bio.Write(CLng(val))
            '
        ElseIf TypeOf val Is Single Then
            bio.Write(CSng(val))
            '
        ElseIf TypeOf val Is Double Then
            bio.Write(CDbl(val))
            '
        ElseIf TypeOf val Is Decimal Then
            bio.Write(CDec(val))
            '
        ElseIf TypeOf val Is Date Then
            bio.Write(VB6Support.DateToDouble6(VB6Methods.CDate6(val)))
            '
        ElseIf TypeOf val Is String Then
            Dim s As String = Functions.IIF(val Is Nothing, "", CStr(val))
            If Not stringIsFixedLength Then
                bio.Write(CShort(s.Length))
            End If
            bio.Write(s.ToCharArray)
            ' check VB6FixedString instances
        ElseIf TypeOf val Is IVB6FixedString Then
            bio.Write(DirectCast(val, IVB6FixedString).Value.ToCharArray)

        ElseIf TypeOf val Is Object Then
            'write the VarType info (saved as an Integer for simplicity)
            bio.Write(CInt(VB6Methods.VarType6(val)))
            bio.Write(ValueToByteArray(val))
            '
        ElseIf TypeOf val Is VB6Variant Then
            Dim v6 As VB6Variant = CType(val, VB6Variant)
            bio.Write(CInt(v6.VarType))
            bio.Write(ValueToByteArray(v6.Value))
            '
        ElseIf val.GetType().IsArray Then
            'arrays can't be written to byte (except Object array explored above)
            Throw New ArgumentException("Unable to read or write arrays.")
        Else
            Throw New ArgumentException("Unable to read/write elements of type " & _
                value.GetType.FullName)
        End If

        'write the sequence and exit
        bio.Close()
        ' MemoryStream.ToArray still works after the writer, and with it the stream, has been
        ' closed.
        Return ms.ToArray
    End Function
    '
    Private Sub ByteArrayToValue(Of T)(ByRef value As T, bytes() As Byte, _
        Optional arrayIsDynamic As Boolean = False, Optional stringIsFixedLength As Boolean = False)
        'prepare the stream to write to (and read from)
        Dim ms As New IO.MemoryStream(bytes)
        Dim bio As New IO.BinaryReader(ms)
        Dim val As Object = value
        '
        'special case: for T = String we assign not a Nothing but an empty string
        If value Is Nothing Then
            If GetType(T) Is GetType(String) Then
                val = ""
            ElseIf GetType(T) Is GetType(Object) Then
                val = VB6VariantMethods.Empty6
            End If
        End If

        '
        'read depending on variable type
        If TypeOf val Is Boolean Then
            val = bio.ReadInt16 <> 0
            '
        ElseIf TypeOf val Is Byte Then
            val = bio.ReadByte
            '
        ElseIf TypeOf val Is Char Then
            val = bio.ReadChar
            '
        ElseIf TypeOf val Is Short Then
            val = bio.ReadInt16
            '
        ElseIf TypeOf val Is Integer Then
            val = bio.ReadInt32
            '
        ElseIf TypeOf val Is Long Then
            val = bio.ReadInt64
            '
        ElseIf TypeOf val Is Single Then
            val = bio.ReadSingle
            '
        ElseIf TypeOf val Is Double Then
            val = bio.ReadDouble
            '
        ElseIf TypeOf val Is Decimal Then
            val = bio.ReadDecimal
            '
        ElseIf TypeOf val Is Date Then
            val = VB6Support.DoubleToDate6(bio.ReadDouble)
            '
        ElseIf TypeOf val Is String Then
            Dim s As String = Functions.IIF(val Is Nothing, "", CStr(val))
            Dim ln As Int16 = CShort(s.Length)
            ' Fixed-length strings keep their current length as the number of characters to read.
            ' Other strings take the count from the Int16 prefix.
            If Not stringIsFixedLength Then
                ln = bio.ReadInt16
            End If
            val = New String(bio.ReadChars(ln))
            '
        ElseIf TypeOf val Is VB6FixedString Then
            '
            Dim vbfs As New VB6FixedString(val.ToString().Length)
            vbfs.Value = New String(bio.ReadChars(vbfs.Value.Length))
            '
        ElseIf TypeOf val Is IVB6FixedString Then
            '
            Dim fs As IVB6FixedString = CType(Activator.CreateInstance(GetType(T)), IVB6FixedString)
            fs.Value = New String(bio.ReadChars(fs.Value.Length))
            '
        ElseIf TypeOf val Is Object Then
            'nothing to read
            '
        ElseIf TypeOf val Is VB6Variant Then
            'nothing to read
            '
        ElseIf val.GetType().IsArray Then
            'arrays can't be written to byte (except Object and VB6Variant array explored above)
            Throw New ArgumentException("Unable to read or write arrays.")
        Else
            Throw New ArgumentException("Unable to read/write elements of type " & _
                value.GetType.FullName)
        End If

        'close the reader and exit
        bio.Close()
        value = CType(val, T)
    End Sub
    '
    Private Function SpecialTransposedArray(value As Array) As Array
        'create a transposed array
        Dim transposedArray As Array = Array.CreateInstance(value.GetType.GetElementType(), _
            value.GetUpperBound(1) + 1, value.GetUpperBound(0) + 1)
        Dim destRow%, destCol%
        'we can finally do the copy (considering that array indexes are inverted)
        For sourceCol As Integer = 0 To value.GetUpperBound(1)
            For sourceRow As Integer = 0 To value.GetUpperBound(0)
                transposedArray.SetValue(value.GetValue(sourceRow, sourceCol), destCol, destRow)
                '
                'go to the next column in the target array
                destCol += 1
                '
                'when you go past the number of columns, create a new row
                If destCol > transposedArray.GetUpperBound(0) Then
                    destCol = 0
                    destRow += 1
                End If
            Next
        Next
        Return transposedArray
    End Function
    '
    Private Function StructureToByteArray(struct As Object, fileMode As OpenMode) As Byte()
        'prepare the stream to write to (and read from)
        Dim ms As New IO.MemoryStream
        Dim bio As New IO.BinaryWriter(ms)

        'scan all the fields in the structure
        For Each fi As FieldInfo In struct.GetType.GetFields
            Dim valueType As Type = fi.FieldType
            Dim value As Object = fi.GetValue(struct)
            '
            'for a valuetype or string we can use the above function
            If valueType Is GetType(String) Then
                'for fixed-length strings, add padding if necessary
                Dim s As String = Functions.IIF(value Is Nothing, "", CStr(value))
                Dim attr As Runtime.InteropServices.MarshalAsAttribute = Functions.GetCustomAttribute(Of MarshalAsAttribute)(fi)
                If Not attr Is Nothing AndAlso attr.Value = UnmanagedType.ByValTStr Then
                    'pad the string if necessary
                    s = s.PadRight(attr.SizeConst)
                Else
                    bio.Write(CShort(s.Length))
                End If
                bio.Write(s.ToCharArray)
            Else
                bio.Write(ValueToByteArray(value))
            End If
        Next
        ' The stream is flushed, not closed, before its bytes are copied out.
        bio.Flush()
        Return ms.ToArray
    End Function
    '
    Private Sub ByteArrayToStructure(Of T)(ByRef struct As T, bytes() As Byte)
        'prepare the stream to write to (and read from)
        Dim ms As New IO.MemoryStream(bytes)
        Dim bio As New IO.BinaryReader(ms)

        'scan all the fields in the structure
        For Each fi As FieldInfo In struct.GetType.GetFields
            Dim valueType As Type = fi.FieldType
            Dim value As Object = Nothing
            '
            'get the correct info from the stream
            If valueType Is GetType(Boolean) Then
                value = bio.ReadBoolean
            ElseIf valueType Is GetType(Short) Then
                value = bio.ReadInt16
            ElseIf valueType Is GetType(Integer) Then
                value = bio.ReadInt32
            ElseIf valueType Is GetType(Long) Then
                value = bio.ReadInt64
            ElseIf valueType Is GetType(Single) Then
                value = bio.ReadSingle
            ElseIf valueType Is GetType(Double) Then
                value = bio.ReadDouble
            ElseIf valueType Is GetType(Date) Then
                value = VB6Support.DoubleToDate6(bio.ReadDouble)
            ElseIf valueType Is GetType(System.Decimal) Then
                value = bio.ReadDecimal
            ElseIf valueType Is GetType(String) Then
                'for fixed-length strings leave just the number of chars
                'specified by the MarshalAs.SizeConst attribute
                Dim s As String = Functions.FixNullString(value)
                Dim attr As Runtime.InteropServices.MarshalAsAttribute = Functions.GetCustomAttribute(Of MarshalAsAttribute)(fi)
                If Not attr Is Nothing AndAlso attr.Value = UnmanagedType.ByValTStr Then
                    'pad the string if necessary
                    s = s.PadRight(attr.SizeConst)
                End If
                'read the characters from the bytestream
                value = New String(bio.ReadChars(s.Length))
            ElseIf valueType Is GetType(VB6FixedString) Then
                'for VB6FixedString we just adopt the length of the value
                'retrieved from the parent variable automatically created
                'by the CreateInitializeUDT6 method
                Dim s As String = DirectCast(value, VB6FixedString).Value
                value = New String(bio.ReadChars(s.Length))
            ElseIf valueType.IsArray OrElse valueType Is GetType(VB6Variant) OrElse _
                    valueType Is GetType(Object) Then
                'these types must be defined within a Variant field
                Throw New ArgumentException("Unable to read or write structures containing " & _
                    "one or more arrays, VB6Variant, or Object elements")
            Else
                'we can't handle VB6FixedString<> and other similar types here
                Throw New ArgumentException("Unable to read or write structures containing " & _
                    "elements of type " & valueType.FullName)
            End If
            'store the value into the structure field
            fi.SetValue(struct, value)
        Next
    End Sub
    '


    '********************************************************************************
    'File reading methods
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Boolean)
        CheckFileNumber(fileNumber)
        'based on current CultureInfo
        FileSystem.Input(fileNumber, value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Byte)
        CheckFileNumber(fileNumber)
        'round values
        value = CByte(GetFileDoubleValue(fileNumber))
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Char)
        CheckFileNumber(fileNumber)
        'based on current CultureInfo
        FileSystem.Input(fileNumber, value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Date)
        CheckFileNumber(fileNumber)
        'based on current CultureInfo
        FileSystem.Input(fileNumber, value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Decimal)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = GetFileDecimalValue(fileNumber)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Double)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = GetFileDoubleValue(fileNumber)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Integer)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = CInt(GetFileDoubleValue(fileNumber))
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Long)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = CLng(GetFileDecimalValue(fileNumber))
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Object)
        CheckFileNumber(fileNumber)
        'the Input method returned a Double, if appropriate, but this doesn't
        'work on non-American cultures
        FileSystem.Input(fileNumber, value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Short)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = CShort(GetFileDoubleValue(fileNumber))
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As Single)
        CheckFileNumber(fileNumber)
        'assigns the VB6 number, can read noninteger in exp form too
        'adjust localized symbols (--> American CultureInfo)
        value = CSng(GetFileDoubleValue(fileNumber))
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As String)
        CheckFileNumber(fileNumber)
        'read a string containing string delimiters or separators
        FileSystem.Input(fileNumber, value)
        ' Strings are adjusted only when DBCS support is configured. FileLineInput6 never adjusts
        ' them.
        If VB6Config.DBCSSupport Then FixSeekPosition(fileNumber, value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As VB6FixedString)
        ' The property is passed ByRef, so VB writes the string that was read back through the
        ' Value setter.
        FileInput6(fileNumber, value.Value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As IVB6FixedString)
        FileInput6(fileNumber, value.Value)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As VB6Variant)
        Dim var As Object = Nothing
        FileInput6(fileNumber, var)
        ' Read as a plain Object first, then wrapped.
        value = VB6VariantMethods.CVar6(var)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FileInputString6(fileNumber%, charCount%) As String
        CheckFileNumber(fileNumber)
        Dim temp$ = FileSystem.InputString(fileNumber, charCount)
        If VB6Config.DBCSSupport Then FixSeekPosition(fileNumber, temp)
        Return temp
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FileLineInput6(fileNumber%) As String
        CheckFileNumber(fileNumber)
        ' Unlike FileInputString6, no DBCS position adjustment is made here.
        Return FileSystem.LineInput(fileNumber)
    End Function
    '
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FileInputString6(fileNumber%, charCount%, dbcsSupport As Boolean) As String
        CheckFileNumber(fileNumber)
        Dim temp$ = FileSystem.InputString(fileNumber, charCount)
        If dbcsSupport Then FixSeekPosition(fileNumber, temp)
        Return temp
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileInput6(fileNumber%, ByRef value As String, dbcsSupport As Boolean)
        CheckFileNumber(fileNumber)
        FileInput6(fileNumber, value)
        If dbcsSupport AndAlso Not VB6Config.DBCSSupport Then FixSeekPosition(fileNumber, value)
    End Sub
    '
    Private Function GetFileDoubleValue(fileNumber As Integer) As Double
        Dim temp As Double
        Dim value As String = Nothing
        FileSystem.Input(fileNumber, value)
        'adjust localized symbols (--> American CultureInfo)
        If Not Double.TryParse(value, NumberStyles.Float, usCulture, temp) Then
            'if parsing failed, attempt to parse a simple float substring
            Dim m As Match = reNumber.Match(value)
            If m.Success Then Double.TryParse(m.Value, NumberStyles.Float, usCulture, temp)
            '
        End If
        Return temp
    End Function
    '
    Private Function GetFileDecimalValue(fileNumber As Integer) As Decimal
        Dim temp As Decimal
        Dim value As String = Nothing
        FileSystem.Input(fileNumber, value)
        'adjust localized symbols (--> American CultureInfo)
        If Not Decimal.TryParse(value, NumberStyles.Float, usCulture, temp) Then
            'if parsing failed, attempt to parse a simple float substring
            Dim m As Match = reNumber.Match(value)
            If m.Success Then Decimal.TryParse(m.Value, NumberStyles.Float, usCulture, temp)
        End If
        Return temp
    End Function
    '
    Private Sub FixSeekPosition(fileNumber%, value$)
        Dim length As Integer = APIWrappers.DBCSCharCount(value)
        If length > 0 Then
            Dim position As Long = FileSeek6(fileNumber)
            FileSeek6(fileNumber, position + length)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function EOF6(fileNumber As Integer) As Boolean
        CheckFileNumber(fileNumber)
        ' The Else branch is also taken when the runtime is not at EOF but EOFSeek holds
        ' Long.MaxValue. That faked EOF is cleared only by FileSeek6 or by reopening the file,
        ' never here.
        If Not FileSystem.EOF(fileNumber) AndAlso OpenFileInfos(fileNumber).EOFSeek <> Long.MaxValue Then
            'to improve speed
            OpenFileInfos(fileNumber).EOFSeek = -1
            Return False
            '
        Else
            Dim mode As OpenMode = OpenFileInfos(fileNumber).Mode
            ' Input, Output and Append files report the runtime EOF unchanged. Only Binary and
            ' Random files get the delayed behaviour.
            If mode <> OpenMode.Binary AndAlso mode <> OpenMode.Random Then
                Return True
            End If
            Dim currPosition As Long = FileSystem.Seek(fileNumber)
            'this assignment is done only the first call
            If OpenFileInfos(fileNumber).EOFSeek < 0 Then _
                OpenFileInfos(fileNumber).EOFSeek = currPosition
            'EOF isn't reached yet if the seek position didn't change
            If OpenFileInfos(fileNumber).EOFSeek = currPosition Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FileAttr6(fileNumber%) As OpenMode
        ' Returns the requested mode, so a file opened as Random reports Random even though the
        ' runtime opened it as Binary.
        CheckFileNumber(fileNumber)
        Return OpenFileInfos(fileNumber).Mode
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileWidth6(fileNumber%, recordWidth%)
        CheckFileNumber(fileNumber)
        FileSystem.FileWidth(fileNumber, recordWidth)
    End Sub

    '********************************************************************************
    'File positioning and information
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function Loc6(fileNumber%) As Long
        ' Only an explicit positive record length converts here. For example, a length of 64 and
        ' byte 200 give 200 \ 64 = 3. With the default length the byte count is returned
        ' unchanged, whereas FileSeek6 falls back to 128.
        CheckFileNumber(fileNumber)
        'Loc returns byte positions, not record numbers, even in Random mode
        If OpenFileInfos(fileNumber).Mode = OpenMode.Random AndAlso _
            OpenFileInfos(fileNumber).RecordLength > 0 Then
            'convert a byte index into a record number
            Return FileSystem.Loc(fileNumber) \ OpenFileInfos(fileNumber).RecordLength
        Else
            Return FileSystem.Loc(fileNumber)
        End If
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function LOF6(fileNumber%) As Long
        CheckFileNumber(fileNumber)
        Return FileSystem.LOF(fileNumber)
    End Function
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileSeek6(fileNumber%, position As Long)
        'convert the Random position to a byte position
        CheckFileNumber(fileNumber)
        If OpenFileInfos(fileNumber).Mode = OpenMode.Random Then
            ' Converts a 1-based record number to a byte position. For example, record 3 with a
            ' length of 128 gives byte 257.
            position = (position - 1) * GetRecordLength(fileNumber) + 1
        End If
        FileSystem.Seek(fileNumber, position)
        If FileSystem.Seek(fileNumber) < FileSystem.LOF(fileNumber) Then
            ' A seek to any position before the last byte ends the faked EOF state. A seek at or
            ' past the end keeps it.
            OpenFileInfos(fileNumber).EOFSeek = -1
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function FileSeek6(fileNumber%) As Long
        CheckFileNumber(fileNumber)
        Dim position As Long = FileSystem.Seek(fileNumber)
        'Seek returns 1-based byte positions, not record numbers, even in Random mode
        If OpenFileInfos(fileNumber).Mode = OpenMode.Random Then
            Dim recordLength As Integer = GetRecordLength(fileNumber)
            'convert a byte index into a 1-based record number
            position = (position - 1 + (recordLength - 1)) \ recordLength + 1
            'VB6 adds 1 to the record number when you write at EOF (hence EOF6 must
            'be called _before_ doing this to discard the last +1)
            If OpenFileInfos(fileNumber).EOFSeek = Long.MaxValue Then position += 1
        End If
        Return position
    End Function

    Private Function GetRecordLength(fileNumber As Integer) As Integer
        Dim length As Integer = OpenFileInfos(fileNumber).RecordLength
        'default for random length
        If length <= 0 Then length = 128
        Return length
    End Function

    '********************************************************************************
    'File writing methods
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePrint6(fileNumber%, ParamArray args() As Object)
        ' ProcessFilePrintArguments changes args in place. A caller that passes its own array,
        ' rather than a list of values, will see the converted values afterwards.
        CheckFileNumber(fileNumber)
        ProcessFilePrintArguments(args)
        FileSystem.Print(fileNumber, args)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePrintLine6(fileNumber%, ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFilePrintArguments(args)
        FileSystem.PrintLine(fileNumber, args)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileWrite6(fileNumber%, ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFileWriteArguments(args)
        FileSystem.Write(fileNumber, args)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileWriteLine6(fileNumber%, ParamArray args() As Object)
        CheckFileNumber(fileNumber)
        ProcessFileWriteArguments(args)
        FileSystem.WriteLine(fileNumber, args)
    End Sub
    '
    Private Sub ProcessFilePrintArguments(args As Object())
        Dim Value As Object
        'parse and, in case, fix each of the passed arguments
        For i As Integer = 0 To args.Length - 1
            Value = args(i)
            ' VB6 Empty prints as an empty string. Spc and Tab markers pass through untouched so
            ' the runtime can lay out the columns.
            If VB6VariantMethods.IsEmpty6(Value) Then
                Value = ""
            ElseIf Not TypeOf Value Is SpcInfo AndAlso Not TypeOf Value Is TabInfo Then
                '
                'in VB6 Print can also display a UDT (but only for modules)
                Value = VB6Utils.GetDisplayString(Value)
            End If
            args(i) = Value
        Next
    End Sub
    '
    Private Sub ProcessFileWriteArguments(args As Object())
        Dim Value As Object
        'parse and, in case, fix each of the passed arguments
        For i As Integer = 0 To args.Length - 1
            Value = args(i)
            ' Empty and Nothing are written as "". Enums are written as their Integer value.
            If VB6VariantMethods.IsEmpty6(Value) OrElse Value Is Nothing Then
                Value = ""
            ElseIf Value.GetType().IsEnum Then
                Value = CInt(Value)
            End If
            args(i) = Value
        Next
    End Sub
    '
    '********************************************************************************
    'File locking
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileLock6(fileNumber%)
        CheckFileNumber(fileNumber)
        FileSystem.Lock(fileNumber)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileLock6(fileNumber%, [record] As Long)
        CheckFileNumber(fileNumber)
        ' Random files are opened as Binary, so the runtime interprets these numbers in Binary
        ' terms, as byte positions rather than records.
        FileSystem.Lock(fileNumber, [record])
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileLock6(fileNumber%, fromRecord As Long, toRecord As Long)
        CheckFileNumber(fileNumber)
        FileSystem.Lock(fileNumber, fromRecord, toRecord)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileUnlock6(fileNumber%)
        CheckFileNumber(fileNumber)
        FileSystem.Unlock(fileNumber)
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileUnlock6(fileNumber%, [record] As Long)
        CheckFileNumber(fileNumber)
        FileSystem.Unlock(fileNumber, [record])
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileUnlock6(fileNumber%, fromRecord As Long, toRecord As Long)
        CheckFileNumber(fileNumber)
        FileSystem.Unlock(fileNumber, fromRecord, toRecord)
    End Sub
    '
    '********************************************************************************
    'General file/directory methods
    '********************************************************************************
    '
    Public Sub ChDir6(path$)
        FileSystem.ChDir(VB6Support.FixNullString0(path))
    End Sub
    '
    Public Sub ChDrive6(path$)
        FileSystem.ChDrive(VB6Support.FixNullString0(path))
    End Sub
    '
    Public Sub FileCopy6(source$, destination$)
        FileSystem.FileCopy(VB6Support.FixNullString0(source), VB6Support.FixNullString0(destination))
    End Sub
    '
    Public Function FileLen6(path$) As Long
        Return FileSystem.FileLen(VB6Support.FixNullString0(path))
    End Function
    '
    Public Sub MkDir6(path$)
        FileSystem.MkDir(VB6Support.FixNullString0(path))
    End Sub
    '
    Public Sub RmDir6(path$)
        FileSystem.RmDir(VB6Support.FixNullString0(path))
    End Sub
    '
    Public Function GetAttr6(path$) As FileAttribute
        Return FileSystem.GetAttr(VB6Support.FixNullString0(path))
    End Function
    '
    Public Sub SetAttr6(path$, attributes As FileAttribute)
        FileSystem.SetAttr(VB6Support.FixNullString0(path), attributes)
    End Sub
    '
    Public Sub Kill6(path$)
        FileSystem.Kill(VB6Support.FixNullString0(path))
    End Sub

    '********************************************************************************
    'Array helper functions
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGetArrayHeader6(Of T)(fileNumber%, ByRef array() As T)
        'prepare VB6 array
        Dim arrayType As Short, arrayCols%, arrayRows%
        FileGet6(fileNumber, arrayType)
        If arrayType = 0 Then
            'treat special case of empty array
            '(note that a single dynamic 0-length array is written as 2,1,0,0)
            array = Nothing
            Exit Sub
        End If
        '
        FileGet6(fileNumber, arrayCols)
        FileGet6(fileNumber, arrayRows)
        ' Despite its name, arrayRows holds the stored lower bound. Only rank 1 with a lower bound
        ' of 0 is accepted.
        If arrayType <> 1 OrElse arrayRows <> 0 Then
            Throw New ArgumentException("Invalid .NET array")
        Else
            array = VB6ArrayMethods.CreateArray6(Of T)(0, arrayCols - 1)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGetArrayHeader6(Of T)(fileNumber%, ByRef array(,) As T)
        'prepare VB6 array
        Dim arrayType As Short, arrayCount1%, arrayCount2%, arrayLBound1%, arrayLBound2%
        FileGet6(fileNumber, arrayType)
        If arrayType = 0 Then
            'treat special case of empty array
            '(note that an empty dynamic 2-dimensional array is written as 2,1,0,0,0,1,0,0)
            array = Nothing
            Exit Sub
        End If
        '
        FileGet6(fileNumber, arrayCount2)
        FileGet6(fileNumber, arrayLBound2)
        FileGet6(fileNumber, arrayCount1)
        FileGet6(fileNumber, arrayLBound1)
        ' Any rank other than 2, or any nonzero lower bound, is rejected.
        If arrayType <> 2 OrElse arrayLBound1 <> 0 OrElse arrayLBound2 <> 0 Then
            Throw New ArgumentException("Invalid .NET array")
        Else
            array = VB6ArrayMethods.CreateArray6(Of T)(0, arrayCount1 - 1, 0, arrayCount2 - 1)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGetArrayHeader6(Of T)(fileNumber%, ByRef array(,,) As T)
        'prepare VB6 array
        Dim arrayType As Short, arrayCount1%, arrayCount2%, arrayCount3%, arrayLBound1%, arrayLBound2%, arrayLBound3%
        FileGet6(fileNumber, arrayType)
        If arrayType = 0 Then
            'treat special case of empty array
            array = Nothing
            Exit Sub
        End If
        '
        FileGet6(fileNumber, arrayCount3)
        FileGet6(fileNumber, arrayLBound3)
        FileGet6(fileNumber, arrayCount2)
        FileGet6(fileNumber, arrayLBound2)
        FileGet6(fileNumber, arrayCount1)
        FileGet6(fileNumber, arrayLBound1)
        ' Zero-based bounds and an exact rank match are required, as for the other ranks.
        If arrayType <> 3 OrElse arrayLBound1 <> 0 OrElse arrayLBound2 <> 0 OrElse arrayLBound3 <> 0 Then
            Throw New ArgumentException("Invalid .NET array")
        Else
            array = VB6ArrayMethods.CreateArray6(Of T)(0, arrayCount1 - 1, 0, arrayCount2 - 1, 0, arrayCount3 - 1)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileGetArrayHeader6(Of T)(fileNumber%, ByRef array(,,,) As T)
        'prepare VB6 array
        Dim arrayType As Short, arrayCount1%, arrayCount2%, arrayCount3%, arrayCount4%
        Dim arrayLBound1%, arrayLBound2%, arrayLBound3%, arrayLBound4%
        FileGet6(fileNumber, arrayType)
        If arrayType = 0 Then
            'treat special case of empty array
            array = Nothing
            Exit Sub
        End If
        '
        FileGet6(fileNumber, arrayCount4)
        FileGet6(fileNumber, arrayLBound4)
        FileGet6(fileNumber, arrayCount3)
        FileGet6(fileNumber, arrayLBound3)
        FileGet6(fileNumber, arrayCount2)
        FileGet6(fileNumber, arrayLBound2)
        FileGet6(fileNumber, arrayCount1)
        FileGet6(fileNumber, arrayLBound1)
        If arrayType <> 4 OrElse arrayLBound1 <> 0 OrElse arrayLBound2 <> 0 OrElse arrayLBound3 <> 0 OrElse arrayLBound4 <> 0 Then
            Throw New ArgumentException("Invalid .NET array")
        Else
            array = VB6ArrayMethods.CreateArray6(Of T)(0, arrayCount1 - 1, 0, arrayCount2 - 1, 0, arrayCount3 - 1, _
                0, arrayCount4 - 1)
        End If
    End Sub
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FilePutArrayHeader6(fileNumber%, array As Array)
        If array Is Nothing Then
            FileSystem.FilePut(fileNumber, CShort(0))
            Exit Sub
        End If
        'For each dimension starting from the last one, save the plausible UBound and the bogus 0
        FileSystem.FilePut(fileNumber, CShort(array.Rank))
        For n As Integer = array.Rank To 1 Step -1
            ' The count is UBound + 1, which assumes a lower bound of 0. The bound is always
            ' written as 0.
            FileSystem.FilePut(fileNumber, array.GetUpperBound(n - 1) + 1)
            FileSystem.FilePut(fileNumber, 0)
        Next
    End Sub

    '********************************************************************************
    'File-related functions
    '********************************************************************************
    '
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Sub FileSetEOF6(fileNumber%)
        ' No range check is made, so the number must already be valid. The mark survives EOF6
        ' calls and is cleared only by FileSeek6 to a position before the end, or by reopening the
        ' file.
        OpenFileInfos(fileNumber).EOFSeek = Long.MaxValue
    End Sub

End Module
