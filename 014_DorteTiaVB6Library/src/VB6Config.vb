''' <summary>
''' Contains many caracteristics that can be modified and which customize the behaviors of VB6Library classes and functions.
''' </summary>
Public Class VB6Config

	''' <summary>
	''' Defines how the VB6 Cls method works.
	''' </summary>
	Public Shared Property ManageGDIClearMethodError As GraphicClearBehavior = GraphicClearBehavior.ThrowIfError

	''' <summary>
	''' Indicates whether the library components must be parsed when the application starts.
	''' </summary>
	Public Shared Property ParseAssembliesAtStartup As Boolean = True

	''' <summary>
	''' Specifies whether unsupported class members throw when they are used.
	''' </summary>
	Public Shared Property ThrowOnUnsupportedMembers As Boolean = False

	''' <summary>
	''' Indicates whether fatal errors must be logged using System.Diagnostics.Trace.
	''' </summary>
	Public Shared Property LogFatalErrors As Boolean = False

	''' <summary>
	''' Emulate GotFocus and LostFocus by intercepting Got/LostFocus of the active form (When the user changes the focused form the library will raise its Got/LostFocus events).
	''' </summary>
	Public Shared Property FocusEventSupport As Boolean = False

	''' <summary>
	''' Indicates the value that is returned by Item and Value properties when a control returns a DAO.Null value.
	''' </summary>
	Public Shared Property ReturnedNullValue As Object = VB6VariantMethods.Null6

	''' <summary>
	''' Specifies the default graphic resource for the DragIcon property of ActiveXControl.
	''' </summary>
	Public Shared Property DragIcon As Bitmap
		Get
			' The built-in default icon is loaded on the first read when none is set, and again on
			' the next read after Nothing is assigned.
			If m_DragIcon Is Nothing Then m_DragIcon = My.Resources.DefaultDragIcon
			Return m_DragIcon
		End Get
		Set(value As Bitmap)
			' Stores the reference as given. The previous bitmap is not disposed here.
			m_DragIcon = value
		End Set
	End Property
	''' <summary>
	''' This is a Shared backing field, so one icon serves every reader in the AppDomain until it is
	''' replaced.
	''' </summary>
	Private Shared m_DragIcon As Bitmap

	''' <summary>
	''' Specifies the DDE application caption.
	''' </summary>
	Public Shared Property DDEAppTitle As String = My.Application.Info.Title

	''' <summary>
	''' Specifies the default DDEAllowLinkSend value.
	''' </summary>
	Public Shared Property DDEAllowLinkSend As Boolean

	''' <summary>
	''' Indicates whether to ignore exceptions thrown in Finalizers.
	''' </summary>
	Public Shared Property IgnoreExceptionsInFinalizers As Boolean

	''' <summary>
	''' Indicates whether to support DBCS characters.
	''' </summary>
	Public Shared Property DBCSSupport As Boolean

	''' <summary>
	''' Indicates whether to UseVBPowerPack.
	''' </summary>
	Public Shared Property UseVBPowerPack As Boolean

	''' <summary>
	''' Indicates whether to UseExCompositeStyle.
	''' </summary>
	Public Shared Property UseExCompositeStyle As Boolean

	''' <summary>
	''' Specifies the default value of UserControl.AutoScaleMode (set to Dpi when Ambient.UIDialogBaseUnits is True).
	''' </summary>
	Public Shared Property UserControlAutoScaleMode As System.Windows.Forms.AutoScaleMode = AutoScaleMode.None

	''' <summary>
	''' Specifies whether the focus rectangle should be displayed.
	''' </summary>
	Public Shared Property DisplayFocusCues As Boolean = False

	''' <summary>
	''' Specifies whether to force the forwarding of ALT KeyDown and KeyUp events to child forms.
	''' </summary>
	Public Shared Property IgnoreAltKeyInMdiChildren As Boolean = False

	''' <summary>
	''' Specifies whether to force the forwarding of ALT KeyDown and KeyUp events to the MDI parent form.
	''' </summary>
	Public Shared Property IgnoreAltKeyInMdiParent As Boolean = False

	''' <summary>
	''' Specifies the name of the application that is forwarded to the accessibility interface.
	''' </summary>
	Public Shared Property AccessibleAppName As String

	''' <summary>
	''' Specifies whether to make a Chr-to-ChrW conversion of the code for text and key arguments of KeyPress event handlers.
	''' </summary>
	Public Shared Property ConvertUnicodeInKeyPress As Boolean = True

	''' <summary>
	''' Specifies whether index values greater than 32767 have to be automatically rounded to fit into the 16 bits range.
	''' </summary>
	Public Shared Property ConvertIndexIntegerToShortRange As Boolean = False

End Class
