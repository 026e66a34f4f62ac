#Region "Compile options"

Option Explicit On
Option Strict On

#End Region

Imports DorteTia.VB6Library.Events

''' <summary>
''' Enables developers to add electronic mail from a messaging systems to a Microsoft Visual Basic application.
''' </summary>
''' <remarks>
''' You can add MAPI messages to a 32-bit Visual Basic project by selecting Microsoft MAPI Controls from the Projects menu. 
''' </remarks>
<VB6Object("MSMAPI.MAPIMessages", IgnoreMembers:="Left|Top", TypeLibrary:="MSMAPI", DependsOnAssemblies:="MSMapi.dll")> _
<System.ComponentModel.ToolboxItem(True)> _
Public Class VB6MAPIMessages
  Inherits VB6Component

  ''' <summary>
  ''' This field is declared without WithEvents, so no event from the mail messages control is
  ''' handled or forwarded by this wrapper.
  ''' </summary>
  Private Control As MSMAPI.MAPIMessages


  '''<exclude/>
  Public Sub New()
    ' Every member delegates to Control, so it has to be assigned here before any property is
    ' touched, including the resets the designer makes when it creates the component. Creating the
    ' COM class throws if the control library is not registered on the machine, and the designer
    ' hits that too.
    Me.Control = New MSMAPI.MAPIMessagesClass()
  End Sub

  ''' <summary>
  ''' Sets and returns the caption of the Address Book dialog box.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("")> _
  Public Property AddressCaption As String
    Get
      ' The designer leaves a property out of generated code when its value equals the
      ' DefaultValue attribute. Each attribute in these wrappers therefore has to match the COM
      ' control's own initial value, or an omitted value would leave the control on a different
      ' setting than the designer shows.
      Return Control.AddressCaption
    End Get
    Set(ByVal value As String)
      Control.AddressCaption = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of edit fields you want your browser to display.
  ''' </summary>
  ''' <returns></returns>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(1))> _
  Public Property AddressEditFieldCount As Short
    Get
      Return Control.AddressEditFieldCount
    End Get
    Set(ByVal value As Short)
      Control.AddressEditFieldCount = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the label that you want displayed on the recipient's listbox, on the Address Book dialog box.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("")> _
  Public Property AddressLabel As String
    Get
      Return Control.AddressLabel
    End Get
    Set(ByVal value As String)
      Control.AddressLabel = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a Boolean value that specifies whether a user has permission to modify displayed recipient address information.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property AddressModifiable As Boolean
    Get
      Return Control.AddressModifiable
    End Get
    Set(ByVal value As Boolean)
      Control.AddressModifiable = value
    End Set
  End Property

  '''<exclude/>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property AddressResolveUI As Boolean
    Get
      Return Control.AddressResolveUI
    End Get
    Set(ByVal value As Boolean)
      Control.AddressResolveUI = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a numeric string value, by which a user's mail system retrieves a specific set of messages when MsgIDs is null or invalid. 
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("")> _
  Public Property FetchMsgType As String
    Get
      Return Control.FetchMsgType
    End Get
    Set(ByVal value As String)
      Control.FetchMsgType = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the order in which the MAPI messages are loaded.
  ''' </summary>
  ''' <remarks>
  ''' If True, messages are sorted in chronological order, otherwise they are unsorted and returned in arbitrary order.
  ''' </remarks>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property FetchSorted As Boolean
    Get
      Return Control.FetchSorted
    End Get
    Set(ByVal value As Boolean)
      Control.FetchSorted = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value, which determines whether you retrieve all messages, or only unread messages.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(True)> _
  Public Property FetchUnreadOnly As Boolean
    Get
      Return Control.FetchUnreadOnly
    End Get
    Set(ByVal value As Boolean)
      Control.FetchUnreadOnly = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the messaging action.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Action As Short
    Get
      ' This and the following members are hidden from the property grid and never serialized, so
      ' the designer does not replay runtime state about the current message or session when the
      ' form loads.
      Return Control.Action
    End Get
    Set(ByVal value As Short)
      Control.Action = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the number of attachments associated with the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentCount As Integer
    Get
      ' This count refers to the message MsgIndex selects, so it changes whenever MsgIndex
      ' changes.
      Return Control.AttachmentCount
    End Get
    Set(ByVal value As Integer)
      Control.AttachmentCount = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a number that indicates the current message attachment.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentIndex As Integer
    Get
      ' The Attachment members read and write the attachment this index selects, so set it before
      ' reading them. Valid values run from 0 to AttachmentCount - 1.
      Return Control.AttachmentIndex
    End Get
    Set(ByVal value As Integer)
      Control.AttachmentIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a string that specifies the partial file name (without path) of the current message attachment.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentName As String
    Get
      Return Control.AttachmentName
    End Get
    Set(ByVal value As String)
      Control.AttachmentName = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the local path name of an existing file, which is the current message attachment.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentPathName As String
    Get
      Return Control.AttachmentPathName
    End Get
    Set(ByVal value As String)
      Control.AttachmentPathName = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns position of an attachment within the message text.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentPosition As Integer
    Get
      Return Control.AttachmentPosition
    End Get
    Set(ByVal value As Integer)
      Control.AttachmentPosition = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value containing the current message attachment type.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property AttachmentType As Short
    Get
      Return Control.AttachmentType
    End Get
    Set(ByVal value As Short)
      Control.AttachmentType = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns an identifier for the conversation thread to which the current message belongs.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgConversationID As String
    Get
      Return Control.MsgConversationID
    End Get
    Set(ByVal value As String)
      Control.MsgConversationID = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the number of messages in the working set (as an Integer value). 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgCount As Integer
    Get
      ' This count is filled by Fetch and stays at whatever the last Fetch produced until Fetch is
      ' called again.
      Return Control.MsgCount
    End Get
    Set(ByVal value As Integer)
      Control.MsgCount = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the date the current message was received.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgDateReceived As String
    Get
      Return Control.MsgDateReceived
    End Get
    Set(ByVal value As String)
      Control.MsgDateReceived = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the unique identifier for the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgID As String
    Get
      Return Control.MsgID
    End Get
    Set(ByVal value As String)
      Control.MsgID = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a number that indicates the current message in the Message Manager. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgIndex As Integer
    Get
      ' The Msg, Attachment and Recip members all act on the message this index selects. Stored
      ' messages run from 0 to MsgCount - 1, and -1 refers to the compose buffer built by Compose,
      ' Reply or Forward.
      Return Control.MsgIndex
    End Get
    Set(ByVal value As Integer)
      Control.MsgIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the body of the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgNoteText As String
    Get
      Return Control.MsgNoteText
    End Get
    Set(ByVal value As String)
      Control.MsgNoteText = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the messaging address for the originator of the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgOrigAddress As String
    Get
      Return Control.MsgOrigAddress
    End Get
    Set(ByVal value As String)
      Control.MsgOrigAddress = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the originator of the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgOrigDisplayName As String
    Get
      Return Control.MsgOrigDisplayName
    End Get
    Set(ByVal value As String)
      Control.MsgOrigDisplayName = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the read status of the current message.
  ''' </summary>
  ''' <remarks>
  ''' When you set MsgRead to True, the message is marked as read. When you set MsgRead to False, the message is either marked as unread or is unchanged depending on your mail system. You must be careful not to reset the message status after your program sets MsgRead to True. Otherwise, the next time you access MsgRead, it returns False even if the message has been read.
  ''' </remarks>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgRead As Boolean
    Get
      Return Control.MsgRead
    End Get
    Set(ByVal value As Boolean)
      Control.MsgRead = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value indicating whether the message originator wants a receipt sent when the message is opened.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgReceiptRequested As Boolean
    Get
      Return Control.MsgReceiptRequested
    End Get
    Set(ByVal value As Boolean)
      Control.MsgReceiptRequested = value
    End Set
  End Property

  ''' <summary>
  ''' Indicates whether the current message has been sent or is new.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgSent As Boolean
    Get
      Return Control.MsgSent
    End Get
    Set(ByVal value As Boolean)
      Control.MsgSent = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the subject of the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgSubject As String
    Get
      Return Control.MsgSubject
    End Get
    Set(ByVal value As String)
      Control.MsgSubject = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a string that specifies the information content of the current message.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property MsgType As String
    Get
      Return Control.MsgType
    End Get
    Set(ByVal value As String)
      Control.MsgType = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the messaging user address.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property RecipAddress As String
    Get
      Return Control.RecipAddress
    End Get
    Set(ByVal value As String)
      Control.RecipAddress = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the number of recipients for a message. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property RecipCount As Integer
    Get
      ' This count belongs to the message MsgIndex selects.
      Return Control.RecipCount
    End Get
    Set(ByVal value As Integer)
      Control.RecipCount = value
    End Set
  End Property

  ''' <summary>
  ''' The displayed name of the user as recorded in the address book. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property RecipDisplayName As String
    Get
      Return Control.RecipDisplayName
    End Get
    Set(ByVal value As String)
      Control.RecipDisplayName = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the current message recipient. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property RecipIndex As Integer
    Get
      ' The Recip members act on the recipient this index selects, from 0 to RecipCount - 1, so
      ' set it before reading them.
      Return Control.RecipIndex
    End Get
    Set(ByVal value As Integer)
      Control.RecipIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a property value that specifies a recipient type. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property RecipType As Short
    Get
      Return Control.RecipType
    End Get
    Set(ByVal value As Short)
      Control.RecipType = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the session's unique identifier.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property SessionID As Integer
    Get
      ' Copy this in from the SessionID of a signed-on VB6MAPISession before calling Fetch,
      ' Compose, Send or Show. Without a session those calls have no mail system to work against.
      Return Control.SessionID
    End Get
    Set(ByVal value As Integer)
      Control.SessionID = value
    End Set
  End Property

  ''' <summary>
  ''' Displays the About dialog box.
  ''' </summary>
  Public Sub AboutBox()
    Control.AboutBox()
  End Sub

  ''' <summary>
  ''' Prepares a new message by clearing the compose buffer, message component control arrays and properties.
  ''' </summary>
  Public Sub Compose()
    ' This clears the compose buffer, so any unsent text, recipients or attachments already set up
    ' there are lost.
    Control.Compose()
  End Sub

  ''' <summary>
  ''' Copies the current message to the compose buffer. 
  ''' </summary>
  Public Sub Copy()
    Control.Copy()
  End Sub

  ''' <summary>
  ''' Deletes the current message, recipient or attachment. 
  ''' </summary>
  ''' <param name="vObj">Specifies whether the current message, recipient or attachment is deleted.</param>
  Public Sub Delete(Optional ByVal vObj As Object = Nothing)
    ' COM treats Missing.Value, not Nothing, as an omitted optional argument, so the control falls
    ' back to its own default target. Passing Nothing through would marshal as an empty variant
    ' instead.
    If vObj Is Nothing Then vObj = System.Reflection.Missing.Value
    Control.Delete(vObj)
  End Sub

  ''' <summary>
  ''' Retrieves messages and stores them in the Message Manager.
  ''' </summary>
  Public Sub Fetch()
    ' FetchMsgType, FetchSorted and FetchUnreadOnly are read when this runs, so set them first.
    ' The working set and MsgCount are replaced by the result.
    Control.Fetch()
  End Sub

  ''' <summary>
  ''' Forwards a message by copying its contents to an editable compose buffer. 
  ''' </summary>
  Public Sub Forward()
    Control.Forward()
  End Sub

  ''' <summary>
  ''' Replies to a message without addressing the reply to all of the original message recipients. 
  ''' </summary>
  Public Sub Reply()
    Control.Reply()
  End Sub

  ''' <summary>
  ''' Replies to a message and addresses the reply to all of the original message recipients. 
  ''' </summary>
  Public Sub ReplyAll()
    Control.ReplyAll()
  End Sub

  ''' <summary>
  ''' Resolves any ambiguous message recipient names.
  ''' </summary>
  ''' <remarks>
  ''' The control first checks names against the user's personal and post office address books (under Microsoft Exchange, it also checks the personal and/or global address books). If exactly one match is found, the name is resolved to unambiguous address values. If ResolveName detects ambiguous names, it displays the Resolve Name dialog box, allowing the user to select a unique recipient name. You access this dialog box when the AddressResolveUI property is set to True. Access to the Personal Address Book (PAB) dialog box is controlled by the AddressCaption property.
  ''' </remarks>
  Public Sub ResolveName()
    ' Whether an ambiguous name opens a dialog depends on AddressResolveUI at the time of this
    ' call.
    Control.ResolveName()
  End Sub

  ''' <summary>
  ''' Saves the current message to the current compose buffer. 
  ''' </summary>
  Public Sub Save()
    Control.Save()
  End Sub

  ''' <summary>
  ''' Prepares and sends the current message.
  ''' </summary>
  ''' <param name="vDialog">If True, the message compose dialog is displayed before sending the message.</param>
  Public Sub Send(Optional ByVal vDialog As Object = Nothing)
    ' As in Delete, an omitted argument becomes Missing.Value so the control applies its own
    ' default for showing the dialog.
    If vDialog Is Nothing Then vDialog = System.Reflection.Missing.Value
    Control.Send(vDialog)
  End Sub

  ''' <summary>
  ''' Displays the Address Book dialog box or the Details dialog box of the current recipient. 
  ''' </summary>
  ''' <param name="vDetails">If True, the Details dialog box of the current recipient is displayed; otherwise, the Address Book dialog box is displayed.</param>
  Public Sub Show(Optional ByVal vDetails As Object = Nothing)
    ' An omitted argument becomes Missing.Value, which the control treats as not supplied rather
    ' than as a value.
    If vDetails Is Nothing Then vDetails = System.Reflection.Missing.Value
    Control.Show(vDetails)
  End Sub


#Region "Operators"

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MAPIMessages
    ' Widening operators let a VB6Variant and this wrapper convert implicitly, even under Option
    ' Strict On, so migrated code can assign them without explicit casts.
    Return VB6Variant.ConvertToType(Of VB6MAPIMessages)(var)
  End Operator

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal obj As VB6MAPIMessages) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6MAPIMessages)(obj)
  End Operator

#End Region

End Class


''' <summary>
''' Enables developers to manage the Messaging API (MAPI) process when adding electronic mail to a Microsoft Visual Basic application.
''' </summary>
''' <remarks>
''' The Microsoft MAPI Controls consist of two separate VBX files: an MAPISession control and an MAPIMessages control. You can add a Microsoft Mail or Microsoft Exchange interface to a 32-bit Visual Basic project by selecting Microsoft MAPI Controls from the Projects menu. This adds both the MAPISession and MAPIMessages controls to the Toolbox. Using the Messaging API launches the mail system and allows the end user to interface with it directly from your application. MAPI requires a messaging user profile that is set up under your messaging system.
''' </remarks>
<VB6Object("MSMAPI.MAPISession", IgnoreMembers:="Left|Top", TypeLibrary:="MSMAPI", DependsOnAssemblies:="MSMapi.dll")> _
<System.ComponentModel.ToolboxItem(True)> _
Public Class VB6MAPISession
  Inherits VB6Component

  ''' <summary>
  ''' This field is declared without WithEvents, so the session control raises no events through
  ''' this wrapper.
  ''' </summary>
  Private Control As MSMAPI.MAPISession


  '''<exclude/>
  Public Sub New()
    ' Creating the COM class throws if the MAPI controls are not registered, and the designer hits
    ' that too when it builds the component.
    Me.Control = New MSMAPI.MAPISessionClass()
  End Sub

  ''' <summary>
  ''' Sets and returns a value, indicating whether the MAPI control should download incoming mail.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(True)> _
  Public Property DownLoadMail As Boolean
    Get
      Return Control.DownLoadMail
    End Get
    Set(ByVal value As Boolean)
      ' This and the other Behavior properties are read when SignOn runs, so changing them after
      ' signing on has no effect on the open session.
      Control.DownLoadMail = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value that specifies whether or not to show a log-on dialog box.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(True)> _
  Public Property LogonUI As Boolean
    Get
      Return Control.LogonUI
    End Get
    Set(ByVal value As Boolean)
      Control.LogonUI = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value that determines whether you want to establish a new mail session with your mail system. 
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property NewSession As Boolean
    Get
      Return Control.NewSession
    End Get
    Set(ByVal value As Boolean)
      Control.NewSession = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a password string.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("")> _
  Public Property Password As String
    Get
      Return Control.Password
    End Get
    Set(ByVal value As String)
      Control.Password = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a string value that specifies a member name as it appears on the System Mail dialog box.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("")> _
  Public Property UserName As String
    Get
      Return Control.UserName
    End Get
    Set(ByVal value As String)
      Control.UserName = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the requested MAPI session action.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Action As Short
    Get
      Return Control.Action
    End Get
    Set(ByVal value As Short)
      Control.Action = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a long integer that represents a mail session ID.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property SessionID As Integer
    Get
      Return Control.SessionID
    End Get
    Set(ByVal value As Integer)
      Control.SessionID = value
    End Set
  End Property

  ''' <summary>
  ''' Displays the About dialog box.
  ''' </summary>
  Public Sub AboutBox()
    Control.AboutBox()
  End Sub

  ''' <summary>
  ''' Signs off an existing mail session.
  ''' </summary>
  Public Sub SignOff()
    ' After signing off, a SessionID already copied into a VB6MAPIMessages no longer refers to a
    ' live session.
    Control.SignOff()
  End Sub

  ''' <summary>
  ''' Starts a new mail session with your mail system.
  ''' </summary>
  Public Sub SignOn()
    ' UserName, Password, LogonUI, NewSession and DownLoadMail are read here, so set them before
    ' this call. SessionID holds the new session afterwards.
    Control.SignOn()
  End Sub

#Region "Operators"

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MAPISession
    ' Widening operators let a VB6Variant and this wrapper convert implicitly under Option Strict
    ' On.
    Return VB6Variant.ConvertToType(Of VB6MAPISession)(var)
  End Operator

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal obj As VB6MAPISession) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6MAPISession)(obj)
  End Operator

#End Region

End Class


''' <summary>
''' Provides low-level communication over a serial port.
''' </summary>
<VB6Object("MSCommLib.MSComm", DefaultMember:="CommPort", IgnoreMembers:="Left|Top", TypeLibrary:="MSCommLib", DependsOnAssemblies:="MSCommLib.dll")> _
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DefaultEvent("OnComm")> _
Public Class VB6MSComm
  Inherits VB6Component

  ''' <summary>
  ''' WithEvents is required so that Control_OnComm can use Handles Control.OnComm. Without it, no
  ''' serial event would reach OnComm.
  ''' </summary>
  Private WithEvents Control As MSCommLib.MSComm


  '''<exclude/>
  Public Sub New()
    ' Creating the COM class throws if the comm control library is not registered, and the
    ' designer also creates it. Control must be set here because every member delegates to it.
    Me.Control = New MSCommLib.MSCommClass()
  End Sub

  ''' <summary>
  ''' Selects whether to enable the DTR when the port is opened and initialized and to return the current DTR condition.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(True)> _
  Public Property DTREnable As Boolean
    Get
      ' As with the mail wrappers, each DefaultValue in this class has to equal the comm control's
      ' own initial value, so that omitted properties end up on the setting the designer shows.
      Return Control.DTREnable
    End Get
    Set(ByVal value As Boolean)
      Control.DTREnable = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value that determines whether the control is to generate an OnComm event when the end of a text stream is detected.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property EOFEnable As Boolean
    Get
      Return Control.EOFEnable
    End Get
    Set(ByVal value As Boolean)
      Control.EOFEnable = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns a value that determines whether Null characters should be discarded when received from a port.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property NullDiscard As Boolean
    Get
      Return Control.NullDiscard
    End Get
    Set(ByVal value As Boolean)
      Control.NullDiscard = value
    End Set
  End Property

  ''' <summary>
  ''' Selects whether to enable the RTS when the port is opened and initialized and to return the current RTS condition.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(False)> _
  Public Property RTSEnable As Boolean
    Get
      Return Control.RTSEnable
    End Get
    Set(ByVal value As Boolean)
      Control.RTSEnable = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the communications port number. 
  ''' </summary>
  ''' <remarks>
  ''' Communications port is identified by a 2-digit identifier. Values range from 1 to 16. If the specified CommPort is unavailable or does not exist, an error occurs when you try to open the port.
  ''' </remarks>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(1))> _
  Public Property CommPort As Short
    Get
      Return Control.CommPort
    End Get
    Set(ByVal value As Short)
      Control.CommPort = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the kind of handshaking used for transmitting and receiving data.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(GetType(MSCommLib.HandshakeConstants), "0")> _
  Public Property Handshaking As MSCommLib.HandshakeConstants
    Get
      Return Control.Handshaking
    End Get
    Set(ByVal value As MSCommLib.HandshakeConstants)
      Control.Handshaking = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the size of the receive buffer, in bytes.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(1024))> _
  Public Property InBufferSize As Short
    Get
      ' The Short type caps the size at 32767 bytes through this wrapper.
      Return Control.InBufferSize
    End Get
    Set(ByVal value As Short)
      Control.InBufferSize = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of characters to be retrieved when the Input property of the control is invoked.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(0))> _
  Public Property InputLen As Short
    Get
      ' With 0, reading Input returns the whole receive buffer. Any other value limits one read to
      ' that many characters.
      Return Control.InputLen
    End Get
    Set(ByVal value As Short)
      Control.InputLen = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the type of data retrieved with the Input property.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(GetType(MSCommLib.InputModeConstants), "0")> _
  Public Property InputMode As MSCommLib.InputModeConstants
    Get
      Return Control.InputMode
    End Get
    Set(ByVal value As MSCommLib.InputModeConstants)
      Control.InputMode = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the size of the transmission buffer, in bytes.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(512))> _
  Public Property OutBufferSize As Short
    Get
      Return Control.OutBufferSize
    End Get
    Set(ByVal value As Short)
      Control.OutBufferSize = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the character displayed in place of a character received when a parity error occurs.
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("?")> _
  Public Property ParityReplace As String
    Get
      Return Control.ParityReplace
    End Get
    Set(ByVal value As String)
      Control.ParityReplace = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of characters in the receive buffer before the control generates an OnComm event (ComEvReceive).
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(0))> _
  Public Property RThreshold As Short
    Get
      ' With 0, the control raises no receive event. With a value such as 1, OnComm fires once
      ' each time a character arrives.
      Return Control.RThreshold
    End Get
    Set(ByVal value As Short)
      Control.RThreshold = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the transmission rate, parity, data bits, and stop bits for the port specified by CommPort. 
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue("9600,n,8,1")> _
  Public Property Settings As String
    Get
      ' The format is rate, parity, data bits and stop bits. For example, "9600,n,8,1" means 9600
      ' baud, no parity, 8 data bits and 1 stop bit.
      Return Control.Settings
    End Get
    Set(ByVal value As String)
      Control.Settings = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of characters in the transmit buffer at which a ComEvSend event occurs. 
  ''' </summary>
  <System.ComponentModel.Category("Behavior")> _
  <System.ComponentModel.DefaultValue(CShort(0))> _
  Public Property SThreshold As Short
    Get
      ' With 0, the control raises no send event when the transmit buffer drains.
      Return Control.SThreshold
    End Get
    Set(ByVal value As Short)
      Control.SThreshold = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the break signal state. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Break As Boolean
    Get
      ' Setting this to True holds the break signal on the line until it is set back to False.
      Return Control.Break
    End Get
    Set(ByVal value As Boolean)
      Control.Break = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the state of the Carrier Detect Line for the communications port. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CDHolding As Boolean
    Get
      Return Control.CDHolding
    End Get
    Set(ByVal value As Boolean)
      Control.CDHolding = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the state of the Clear to Send line.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CTSHolding As Boolean
    Get
      Return Control.CTSHolding
    End Get
    Set(ByVal value As Boolean)
      Control.CTSHolding = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the state of the Data Set Ready line.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property DSRHolding As Boolean
    Get
      Return Control.DSRHolding
    End Get
    Set(ByVal value As Boolean)
      Control.DSRHolding = value
    End Set
  End Property

  ''' <summary>
  ''' Returns any communication or error event that occurs during the connection.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CommEvent As Short
    Get
      ' Read this inside an OnComm handler to tell which communication or error event fired, since
      ' the event itself carries no arguments.
      Return Control.CommEvent
    End Get
    Set(ByVal value As Short)
      Control.CommEvent = value
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CommID As Integer
    Get
      Return Control.CommID
    End Get
    Set(ByVal value As Integer)
      Control.CommID = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the number of characters present in the receive buffer.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property InBufferCount As Short
    Get
      Return Control.InBufferCount
    End Get
    Set(ByVal value As Short)
      Control.InBufferCount = value
    End Set
  End Property

  ''' <summary>
  ''' Returns and removes a stream of data from the receive buffer.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Input As Object
    Get
      ' Reading this removes data from the receive buffer, so each read consumes it, including a
      ' debugger watch that evaluates the property. The value is a String or a byte array
      ' depending on InputMode.
      Return Control.Input
    End Get
    Set(ByVal value As Object)
      Control.Input = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the number of characters currently in the transmit buffer waiting to be sent with the Output property.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property OutBufferCount As Short
    Get
      Return Control.OutBufferCount
    End Get
    Set(ByVal value As Short)
      Control.OutBufferCount = value
    End Set
  End Property

  ''' <summary>
  ''' Writes a stream of data to the transmit buffer.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Output As Object
    Get
      Return Control.Output
    End Get
    Set(ByVal value As Object)
      ' Assigning this queues the value on the port for sending, so it is hidden from
      ' serialization to keep the designer from emitting a write at form load.
      Control.Output = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the state of the communications port (either open or closed).
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property PortOpen As Boolean
    Get
      Return Control.PortOpen
    End Get
    Set(ByVal value As Boolean)
      ' Setting this to True opens the port chosen by CommPort with the current Settings, and an
      ' unavailable port raises its error here. Because it is not serialized, the designer never
      ' opens the port while the form initializes.
      Control.PortOpen = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of milliseconds until an OnComm event (ComEvCD) is generated.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CDTimeout As Integer
    Get
      Return Control.CDTimeout
    End Get
    Set(ByVal value As Integer)
      Control.CDTimeout = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of milliseconds until an OnComm event (ComEvCTS) is generated.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property CTSTimeout As Integer
    Get
      Return Control.CTSTimeout
    End Get
    Set(ByVal value As Integer)
      Control.CTSTimeout = value
    End Set
  End Property

  ''' <summary>
  ''' Sets and returns the number of milliseconds until an OnComm event (ComEvDSR) is generated.
  ''' </summary>
  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property DSRTimeout As Integer
    Get
      Return Control.DSRTimeout
    End Get
    Set(ByVal value As Integer)
      Control.DSRTimeout = value
    End Set
  End Property

  <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property Interval As Integer
    Get
      Return Control.Interval
    End Get
    Set(ByVal value As Integer)
      Control.Interval = value
    End Set
  End Property

  ''' <summary>
  ''' Displays the About dialog box.
  ''' </summary>
  Public Sub AboutBox()
    Control.AboutBox()
  End Sub

#Region "Events"

  '''<exclude/>
  Public Event OnComm As VB6EventHandler

#End Region

#Region "Event Raisers"

  '''<exclude/>
  Private Sub Control_OnComm() Handles Control.OnComm
    ' The event is raised by name, so this string must match the OnComm declaration and the
    ' DefaultEvent attribute on the class; a rename has to change all three.
    VB6EventDispatcher.Raise(Me, "OnComm")
  End Sub

#End Region

#Region "Operators"

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MSComm
    ' Widening operators let a VB6Variant and this wrapper convert implicitly under Option Strict
    ' On.
    Return VB6Variant.ConvertToType(Of VB6MSComm)(var)
  End Operator

  '''<exclude/>
  Public Shared Widening Operator CType(ByVal obj As VB6MSComm) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6MSComm)(obj)
  End Operator

#End Region

End Class
