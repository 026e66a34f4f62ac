' Declares some of this form's controls, the nested LockInfo class and a private ViewState enum.
' LockInfo pairs a description with an Ssn and answers feature questions by finding the first
' entry in ProductHelper.LockProducts with the same Ssn. Lock-type and display checks instead test
' bits returned by byLT().
Imports DorteTia.VB6Library
Imports DevExpress.XtraEditors
Imports IxlaLix
Imports IxlaLix.Product
Imports IxlaLix.Helper
Imports System.Xml.Serialization
Imports System.Runtime
Imports IxlaLix.Docking
Imports ZenteBex.LockView.Common
Imports ZenteBex.LockView.LockMan

Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

    Public WithEvents cmbRadioType As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents lblRadioType As DorteTia.VB6Library.VB6Label
    Public WithEvents chke150Prox As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtConfigDSN As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtManufDSN As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdDoorSwitch As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdScanParams As DorteTia.VB6Library.VB6CommandButton

    <Obsolete("Since 5.6.1. Use product concept")>
    Partial Public Class LockInfo
        Public Description As String
        Public Ssn As String

        Public Function IsHubLock() As Boolean
            ' When no product matches, the null-conditional gives Nothing and If falls back to
            ' False; the other Is checks behave the same way.
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.IsHub, False)
        End Function

        Public Function IsNewMemChip() As Boolean
            ' Unlike the other checks, an unmatched Ssn yields True here, because the Nothing
            ' comparison falls to the True default.
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.GetMemoryChip = 1, True)
        End Function

        Public Function IsFlexLion() As Boolean
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.IsFlexLion, False)
        End Function

        Public Function IsMetro() As Boolean
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.IsMetro, False)
        End Function

        Public Function IsNarc() As Boolean
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.IsNarcId, False)
        End Function

        Public Function Is150series() As Boolean
            Return If(ProductHelper.LockProducts.FirstOrDefault(Function(e) e.Ssn = Ssn)?.Type = LockType.Pro150, False)
        End Function

        Public Sub New(desc As String, theSsn As String)
            Description = desc
            Me.Ssn = theSsn
        End Sub

        Public Function IsLockType(theLT As Byte) As Boolean
            ' This is a bit test: the result is True when byLT() and theLT share any set bit, so a
            ' value of 40 passes IsLockType(8) and IsLockType(32).
            Return (byLT() And theLT) <> 0
        End Function
        Public Function IsSSNID(theSsn As String) As Boolean
            Return (theSsn = Me.Ssn)
        End Function
        Public Function HasDisplay() As Boolean
            ' Setting either bit 8 or bit 32 is enough to make this False.
            Return Not IsLockType(8) AndAlso Not IsLockType(32)
        End Function
        Public Overrides Function ToString() As String
            Return Me.Description
        End Function
    End Class

    Private Enum ViewState As Integer
        Locks = 0
        OneConfig = 1
        AllConfigs = 2
        ''' <summary>
        ''' This is an alias of AllConfigs, so both names hold 2 and compare equal.
        ''' </summary>
        View_Config = AllConfigs
    End Enum

End Class
