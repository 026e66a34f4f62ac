' Declares shared data shapes: flag structures marshalled for COM, a document type enum, bit-flag
' hardware states and a read-only lock descriptor interface.
Imports System.Runtime.InteropServices

''' <summary>
''' VariantBool marshals each Boolean as a 16-bit VARIANT_BOOL for COM interop.
''' </summary>
Friend Structure ACCESS_PARAMS    ' dbSource access table import parameter structure for the LV Access table 
    <MarshalAs(UnmanagedType.VariantBool)> Public Compatible As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public HasAccess As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public Deleted As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public Completed As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public Changed As Boolean
End Structure

Public Enum DOCTYPE
    None = 0
    Text = 1
    CSV = 2
    XLS = 3
End Enum

''' <summary>
''' Each value is a distinct bit, so states combine with Or and are tested with And. JP_BIT is 128,
''' leaving 32 and 64 unused.
''' </summary>
Public Enum HARDWARE_STATE
    TEMP_HW_PRESENT = 1
    NETW_HW_PRESENT = 2
    TEMP_HW_ENABLED = 4
    NETW_HW_ENABLED = 8
    NETW_HW_NORVIREL = 16
    JP_BIT = 128
End Enum

Public Interface ILock
    ReadOnly Property SSN As Integer
    ReadOnly Property Type As String
    ReadOnly Property Code As String
    ReadOnly Property HW_Code As String
    ReadOnly Property HW_Filename_Prefix As String
    ReadOnly Property MaxUsers As Integer
    ReadOnly Property MaxLatches As Integer
    ReadOnly Property HasResistor As Boolean
    ReadOnly Property HasSplitter As Boolean
    ReadOnly Property HasNetwork As Boolean
    ReadOnly Property HasDisplay As Boolean
    ReadOnly Property MA As String
End Interface

''' <summary>
''' Supervisor uses the same VARIANT_BOOL marshalling as ACCESS_PARAMS.
''' </summary>
Friend Structure MFUSER
    Public PIN As String
    Public DualPIN As String
    Public Type As String
    <MarshalAs(UnmanagedType.VariantBool)> Public Supervisor As Boolean
End Structure
