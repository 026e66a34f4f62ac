' Turns the inherited VB6CheckBox into an always-graphical toggle button that follows the VB6
' Threed SSRibbon API. Ribbons on the same parent with the same nonzero GroupNumber are kept
' mutually exclusive: when one turns on, OnCheckedChanged switches the others off through their
' Value property. Value exposes the base tri-state check value as a Boolean, and OnClickEvent
' reports it to Click handlers as -1 or 0. Alignment and PictureAlignment translate between
' Constants_Alignment and ContentAlignment. Many VB6 members only return a fixed value, and their
' setters pass the assigned value to VB6Errors. Mouse overrides hand each event to
' VB6SSCheck.DispatchMouseEvent after the base handler has run.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Internals
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.Threed


'===================================================================================================
' VB6SSRibbon
'===================================================================================================

<ToolboxItem(False), DefaultEvent("Click")> _
<VB6Object("Threed.SSRibbon", DefaultPropertyValues := "BackColor=&H8000000F,GroupAllowAllUp=True,GroupNumber=1", _
           IgnoreMembers := "AutoSize|MouseIcon|Picture.+|Shape.*", TranslateMembers := "AutoSize=AutoSize6", DefaultMember := "Value")> _
Public Class VB6SSRibbon
  Inherits VB6CheckBox

   ' --- fields

   Private m_GroupAllowAllUp As Boolean = True
   ''' <summary>
   ''' GroupNumber starts at 1 and GroupAllowAllUp at True, matching the DefaultPropertyValues of
   ''' the VB6Object attribute and the DefaultValue attributes on both properties, so a new control
   ''' agrees with one loaded with default values.
   ''' </summary>
   Private m_GroupNumber As Short = 1
   ''' <summary>
   ''' Keeps the exact VB6 value last given to PictureAlignment, because ImageAlign cannot give it
   ''' back: several VB6 values map to the same ContentAlignment. The starting ssCenterMiddle
   ''' matches the MiddleCenter default of ImageAlign.
   ''' </summary>
   Private m_PictureAlignment As Constants_Alignment = Constants_Alignment.ssCenterMiddle
   ''' <summary>
   ''' Untyped holder behind TagVariant; whatever is assigned is stored and returned without
   ''' conversion.
   ''' </summary>
   Private m_TagVariant As Object

   ' --- constructor

   Public Sub New()
      ' Every ribbon is drawn as a graphical button from construction on; the shadowed Style below
      ' gives code typed as VB6SSRibbon no way to change this.
      MyBase.Style = VBRUN.ButtonConstants.vbButtonGraphical
   End Sub


   ' --- properties

   <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property Style() As VBRUN.ButtonConstants
      Get
         ' The getter reports the graphical style whatever the base holds, and the setter discards
         ' its value, so assigning Style here neither takes effect nor raises an error.
         Return VBRUN.ButtonConstants.vbButtonGraphical
      End Get
      Set(ByVal value As VBRUN.ButtonConstants)
         ' nothing to do
      End Set
   End Property


   ' unsupported properties

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property ActiveColors() As Boolean
      Get
         ' The getter gives a fixed default, and the setter passes the assigned value and that
         ' same default to VB6Errors.CheckSupportedValue. Most of the unsupported properties below
         ' follow this pattern.
         Return False
      End Get
      Set(ByVal value As Boolean)
         ' The expected value passed here must stay equal to the getter's result, so code that
         ' reads the property and writes the result back passes the check.
         VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
      End Set
   End Property

   ''' <summary>
   ''' Has no backing field: each read is derived from TextAlign and each write goes into it, so
   ''' TextAlign and Alignment cannot disagree.
   ''' </summary>
   Public Shadows Property Alignment() As Constants_Alignment
      Get
         ' Example: when TextAlign is MiddleRight, the getter returns ssRightMiddle, and assigning
         ' ssRightMiddle sets TextAlign back to MiddleRight.
         Select Case TextAlign
            Case ContentAlignment.TopLeft : Return Constants_Alignment.ssLeftTop
            Case ContentAlignment.MiddleLeft : Return Constants_Alignment.ssLeftMiddle
            Case ContentAlignment.BottomLeft : Return Constants_Alignment.ssLeftBottom
            Case ContentAlignment.TopRight : Return Constants_Alignment.ssRightTop
            Case ContentAlignment.MiddleRight : Return Constants_Alignment.ssRightMiddle
            Case ContentAlignment.BottomRight : Return Constants_Alignment.ssRightBottom
            Case ContentAlignment.TopCenter : Return Constants_Alignment.ssCenterTop
            Case ContentAlignment.MiddleCenter : Return Constants_Alignment.ssCenterMiddle
            Case ContentAlignment.BottomCenter : Return Constants_Alignment.ssCenterBottom
            ' ContentAlignment has nine named values and all of them are listed above, so this
            ' branch is reached only for a numeric value outside them, and it returns the zero
            ' value of Constants_Alignment.
            Case Else
               ' NONTRANSLATABLE: we return the default value
               Return CType(0, Constants_Alignment)
         End Select
      End Get
      Set(ByVal value As Constants_Alignment)
         ' Only the nine edge and centre values are mapped. Caption-relative values such as
         ' ssLeftOfCaption, and any other value, leave TextAlign unchanged, and no error is
         ' raised.
         Select Case value
            Case Constants_Alignment.ssLeftTop : TextAlign = ContentAlignment.TopLeft
            Case Constants_Alignment.ssLeftMiddle : TextAlign = ContentAlignment.MiddleLeft
            Case Constants_Alignment.ssLeftBottom : TextAlign = ContentAlignment.BottomLeft
            Case Constants_Alignment.ssRightTop : TextAlign = ContentAlignment.TopRight
            Case Constants_Alignment.ssRightMiddle : TextAlign = ContentAlignment.MiddleRight
            Case Constants_Alignment.ssRightBottom : TextAlign = ContentAlignment.BottomRight
            Case Constants_Alignment.ssCenterTop : TextAlign = ContentAlignment.TopCenter
            Case Constants_Alignment.ssCenterMiddle : TextAlign = ContentAlignment.MiddleCenter
            Case Constants_Alignment.ssCenterBottom : TextAlign = ContentAlignment.BottomCenter
         End Select
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property AutoSize6() As Constants_AutoSizeButton
      Get
         ' The VB6Object attribute translates the VB6 member AutoSize to AutoSize6, and the name
         ' "AutoSize" is passed to the check below, so any error names the member the VB6 code
         ' used.
         Return Constants_AutoSizeButton.ssNoneAutoSizeButton
      End Get
      Set(ByVal value As Constants_AutoSizeButton)
         VB6Errors.CheckSupportedValue(Me, value, Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property BackStyle() As Constants_BackStyle
      Get
         Return Constants_BackStyle.ssOpaque
      End Get
      Set(ByVal value As Constants_BackStyle)
         VB6Errors.CheckSupportedValue(Me, value, Constants_BackStyle.ssOpaque, "BackStyle")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property BevelWidth() As Short
      Get
         ' The fixed bevel width is 2. The setter compares against 2S, a Short literal, so both
         ' sides of the check have the same type as the property.
         Return 2
      End Get
      Set(ByVal value As Short)
         VB6Errors.CheckSupportedValue(Me, value, 2S, "BevelWidth")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property ButtonStyle() As Constants_ButtonStyle
      Get
         Return Constants_ButtonStyle.ssFollowOS
      End Get
      Set(ByVal value As Constants_ButtonStyle)
         VB6Errors.CheckSupportedValue(Me, value, Constants_ButtonStyle.ssFollowOS, "ButtonStyle")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property CaptionStyle() As Constants_CaptionStyle
      Get
         Return Constants_CaptionStyle.ssStandard
      End Get
      Set(ByVal value As Constants_CaptionStyle)
         VB6Errors.CheckSupportedValue(Me, value, Constants_CaptionStyle.ssStandard, "CaptionStyle")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property DataBindings() As VB6DataBindings
      Get
         ' Nothing is both what the getter returns and the expected value given to the setter's
         ' check.
         Return Nothing
      End Get
      Set(ByVal value As VB6DataBindings)
         ' must be set to the same value returned by the Getter
         VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property Font3D() As Constants_Font3D
      Get
         Return Constants_Font3D.ssNoneFont3D
      End Get
      Set(ByVal value As Constants_Font3D)
         VB6Errors.CheckSupportedValue(Me, value, Constants_Font3D.ssNoneFont3D, "Font3D")
      End Set
   End Property


   ''' <summary>
   ''' Stored and returned as assigned. OnCheckedChanged does not read it; group exclusivity there
   ''' depends only on GroupNumber.
   ''' </summary>
   <Category("Behavior"), DefaultValue(True)> _
   Public Property GroupAllowAllUp() As Boolean
      Get
         Return m_GroupAllowAllUp
      End Get
      Set(ByVal value As Boolean)
         m_GroupAllowAllUp = value
      End Set
   End Property

   ''' <summary>
   ''' OnCheckedChanged compares this value between ribbons on the same parent. A ribbon with group
   ''' 0 never switches others off when it turns on.
   ''' </summary>
   <Category("Behavior"), DefaultValue(1)> _
   Public Property GroupNumber() As Short
      Get
         Return m_GroupNumber
      End Get
      Set(ByVal value As Short)
         ' Only stores the number; exclusivity is not re-applied here. Two ribbons that are both
         ' on stay on after being moved into the same group, until a later change turns one of
         ' them on.
         m_GroupNumber = value
      End Set
   End Property

   ''' <summary>
   ''' Enforces one-down-per-group. When this ribbon turns on, every other ribbon on the same parent
   ''' with the same nonzero GroupNumber that is on is switched off.
   ''' </summary>
   Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
      ' The base handler runs first, before any other ribbon in the group is switched off.
      MyBase.OnCheckedChanged(e)

      ' we only care if we're on
      If Not Me.Value Then
         ' Turning a ribbon off never forces another ribbon on, so a group can be left with no
         ' ribbon down.
         Exit Sub
      End If

      Dim coll As VB6ControlCollection
      ' Siblings come from VB6Utils.GetControlsOnSameParent. When it returns Nothing, there is
      ' nothing to scan.
      coll = VB6Utils.GetControlsOnSameParent(Me)
      If coll Is Nothing Then
         Exit Sub
      End If

      ' loop over other SSRibbons with same container
      Dim obj As Object
      Dim other As VB6SSRibbon
      ' Example: ribbons A, B and C have GroupNumber 1 and A is on. The user turns B on, so this
      ' loop finds A (same group, on, not B) and sets A off. C is already off and is skipped, and
      ' B skips itself through the IsNot Me test.
      For Each obj In coll
         other = TryCast(obj, VB6SSRibbon)
         If other IsNot Nothing _
            AndAlso other.GroupNumber = Me.GroupNumber _
            AndAlso other.Value _
            AndAlso other IsNot Me _
            AndAlso Me.GroupNumber <> 0 _
         Then
            ' Setting the sibling's Value may run its own OnCheckedChanged. That call returns at
            ' its first test because the sibling's Value is then False, so it does not start a
            ' further scan.
            other.Value = False
         End If
      Next
   End Sub

   <DefaultValue(False), Category("Appearance")> _
   Public Shadows Property Value() As Boolean
      Get
         ' True only for vbChecked, so a base value of vbGrayed reads as False.
         Return MyBase.Value = VBRUN.CheckBoxConstants.vbChecked
      End Get
      Set(ByVal value As Boolean)
         ' A Boolean has only two states, so through this property a ribbon can be set only
         ' checked or unchecked, never grayed.
         If value Then
            MyBase.Value = VBRUN.CheckBoxConstants.vbChecked
         Else
            MyBase.Value = VBRUN.CheckBoxConstants.vbUnchecked
         End If
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property MarqueeDelay() As Short
      Get
         ' Unlike the properties checked with CheckSupportedValue, this setter does not compare
         ' the value: any assignment, including 120, goes to VB6Errors.UnsupportedMember. The
         ' other Marquee and PictureAnimation members that call UnsupportedMember behave the same
         ' way.
         Return 120
      End Get
      Set(ByVal value As Short)
         VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property MarqueeDirection() As Constants_MarqueeDirection
      Get
         Return Constants_MarqueeDirection.ssMDRightToLeft
      End Get
      Set(ByVal value As Constants_MarqueeDirection)
         VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property MarqueeScrollAmount() As Short
      Get
         Return 1
      End Get
      Set(ByVal value As Short)
         VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property MarqueeStyle() As Constants_MarqueeStyle
      Get
         Return Constants_MarqueeStyle.ssNoneMarquee
      End Get
      Set(ByVal value As Constants_MarqueeStyle)
         VB6Errors.CheckSupportedValue(Me, value, Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
      End Set
   End Property


   <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.[Object])> _
   Public Shadows ReadOnly Property [Object]() As Object
      Get
         ' Returns the control itself, so VB6 code that goes through .Object reaches this object's
         ' own members.
         Return Me
      End Get
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property Outline() As Boolean
      Get
         Return True
      End Get
      Set(ByVal value As Boolean)
         VB6Errors.CheckSupportedValue(Me, value, True, "Outline")
      End Set
   End Property


   ''' <summary>
   ''' Shadows the base Picture only to add designer, localization and VB6 binary-format attributes.
   ''' The image itself stays in the base Picture property.
   ''' </summary>
   <Localizable(True), DefaultValue(GetType(System.Drawing.Image), Nothing), Category("Appearance"), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
   Public Shadows Property Picture() As System.Drawing.Image
      Get
         Return MyBase.Picture
      End Get
      Set(ByVal value As System.Drawing.Image)
         MyBase.Picture = value
      End Set
   End Property


   ''' <summary>
   ''' The getter returns the stored VB6 value rather than deriving it from ImageAlign, so a
   ''' caption-relative value reads back as it was assigned.
   ''' </summary>
   Public Shadows Property PictureAlignment() As Constants_Alignment
      Get
         Return m_PictureAlignment
      End Get
      Set(ByVal value As Constants_Alignment)
         Select Case value
            Case Constants_Alignment.ssLeftTop : [ImageAlign] = ContentAlignment.TopLeft
            ' Caption-relative values share the mapping of the matching edge. For example,
            ' ssLeftOfCaption places the image at MiddleLeft, the same as ssLeftMiddle, yet the
            ' getter still returns ssLeftOfCaption.
            Case Constants_Alignment.ssLeftMiddle, Constants_Alignment.ssLeftOfCaption : [ImageAlign] = ContentAlignment.MiddleLeft
            Case Constants_Alignment.ssLeftBottom : [ImageAlign] = ContentAlignment.BottomLeft
            Case Constants_Alignment.ssRightTop : [ImageAlign] = ContentAlignment.TopRight
            Case Constants_Alignment.ssRightMiddle, Constants_Alignment.ssRightOfCaption : [ImageAlign] = ContentAlignment.MiddleRight
            Case Constants_Alignment.ssRightBottom : [ImageAlign] = ContentAlignment.BottomRight
            Case Constants_Alignment.ssCenterTop, Constants_Alignment.ssTopOfCaption : [ImageAlign] = ContentAlignment.TopCenter
            Case Constants_Alignment.ssCenterMiddle : [ImageAlign] = ContentAlignment.MiddleCenter
            Case Constants_Alignment.ssCenterBottom, Constants_Alignment.ssBottomOfCaption : [ImageAlign] = ContentAlignment.BottomCenter
         End Select
         ' Stored even when no case matched. In that case ImageAlign keeps its previous value
         ' while the getter returns the new one.
         m_PictureAlignment = value
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureAnimationCount() As Short
      Get
         Return 0
      End Get
      Set(ByVal value As Short)
         VB6Errors.CheckSupportedValue(Me, value, 0S, "PictureAnimationCount")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureAnimationDelay() As Short
      Get
         Return 60
      End Get
      Set(ByVal value As Short)
         VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureAnimationEnabled() As Boolean
      Get
         Return True
      End Get
      Set(ByVal value As Boolean)
         VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureFrame() As Short
      Get
         Return 1
      End Get
      Set(ByVal value As Short)
         VB6Errors.UnsupportedMember(Me, "PictureFrame")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureFrames() As Short
      Get
         Return 0
      End Get
      Set(ByVal value As Short)
         VB6Errors.CheckSupportedValue(Me, value, 0S, "PictureFrames")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureDisabled() As System.Drawing.Image
      Get
         Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
         ' must be set to the same value returned by the Getter
         VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDisabled")
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureDisabledFrames() As Short
      Get
         Return 0
      End Get
      Set(ByVal value As Short)
         VB6Errors.CheckSupportedValue(Me, value, 0S, "PictureDisabledFrames")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureDn() As System.Drawing.Image
      Get
         Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
         ' must be set to the same value returned by the Getter
         VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDn")
      End Set
   End Property

   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureDnFrames() As Short
      Get
         Return 0
      End Get
      Set(ByVal value As Short)
         VB6Errors.CheckSupportedValue(Me, value, 0S, "PictureDnFrames")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureUp() As System.Drawing.Image
      Get
         Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
         ' must be set to the same value returned by the Getter
         VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureUp")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property PictureDnChange() As Constants_PictureDnChange
      Get
         Return Constants_PictureDnChange.ssNoChange
      End Get
      Set(ByVal value As Constants_PictureDnChange)
         VB6Errors.CheckSupportedValue(Me, value, Constants_PictureDnChange.ssNoChange, "PictureDnChange")
      End Set
   End Property


   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property PictureMaskColor() As Color
      Get
         ' PictureMaskColor and PictureMaskColorSource both read and write the same base
         ' MaskColor. Setting either one changes what both return, and the last assignment wins.
         Return MyBase.MaskColor
      End Get
      Set(ByVal value As Color)
         MyBase.MaskColor = value
      End Set
   End Property


   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property PictureMaskColorSource() As Color
      Get
         ' Example: assigning Red to PictureMaskColor and then Blue to PictureMaskColorSource
         ' leaves both properties returning Blue.
         Return MyBase.MaskColor
      End Get
      Set(ByVal value As Color)
         MyBase.MaskColor = value
      End Set
   End Property


   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property PictureUseMask() As Boolean
      Get
         ' Forwards to the base UseMaskColor flag, which switches on or off the use of the
         ' MaskColor set through the two properties above.
         Return MyBase.UseMaskColor
      End Get
      Set(ByVal value As Boolean)
         MyBase.UseMaskColor = value
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property RoundedCorners() As Boolean
      Get
         Return True
      End Get
      Set(ByVal value As Boolean)
         VB6Errors.CheckSupportedValue(Me, value, True, "RoundedCorners")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property Shape() As System.Drawing.Image
      Get
         Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
         ' must be set to the same value returned by the Getter
         VB6Errors.CheckSupportedValue(Me, value, Nothing, "Shape")
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property ShapeSize() As Constants_ShapeSize
      Get
         Return Constants_ShapeSize.ssControlToShape
      End Get
      Set(ByVal value As Constants_ShapeSize)
         VB6Errors.CheckSupportedValue(Me, value, Constants_ShapeSize.ssControlToShape, "ShapeSize")
      End Set
   End Property


   ''' <summary>
   ''' The StringConverter lets the designer edit the value as text, while code may store any
   ''' object. The DefaultValue of Nothing means an unset tag counts as the default value.
   ''' </summary>
   <DefaultValue(CStr(Nothing)), TypeConverter(GetType(System.ComponentModel.StringConverter)), Category("Misc")> _
   Public Property TagVariant() As Object
      Get
         Return m_TagVariant
      End Get
      Set(ByVal value As Object)
         m_TagVariant = value
      End Set
   End Property


   <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), _
   Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
   VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property Windowless() As Boolean
      Get
         Return False
      End Get
      Set(ByVal value As Boolean)
         VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
      End Set
   End Property


   ' --- methods

   Public Sub PlaySoundFile(ByVal soundFile As String)
      ' The path is passed unchanged to APIWrappers.PlayWaveFile; no check of empty or missing
      ' file names is made here.
      APIWrappers.PlayWaveFile(soundFile)
   End Sub


   ' --- events

   Public Event Click As VB6ByrefShortEventHandler

   ''' <summary>
   ''' Raises Click with the VB6 Boolean encoding: on becomes -1 and off becomes 0. For example, a
   ''' ribbon that is down gives value -1. IIf evaluates both arms and returns an Object, which
   ''' CShort turns into the Short passed to the dispatcher.
   ''' </summary>
   Protected Overrides Sub OnClickEvent()
      ' convert boolean value to VB6
      Dim value As Short = CShort(IIf(Me.Value, -1, 0))
      ' raise event
      VB6ByrefShortEventDispatcher.Raise(Me, "Click", value)
   End Sub


   Public Event MouseDown As VB6MouseEventHandler

   Public Event MouseMove As VB6MouseEventHandler

   Public Event MouseUp As VB6MouseEventHandler

   Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
      ' set dummy return value so that the base method does NOT call the OnClickEvent method
      VB6Utils.IgnoreThisEvent = "MouseDown"
      ' IgnoreThisEvent must already name this event when the base handler runs. Setting it after
      ' this call would come too late to keep the base from calling OnClickEvent.
      MyBase.OnMouseDown(e)
      ' dispatch the event for this and container controls
      VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
   End Sub

   ''' <summary>
   ''' Same order as OnMouseDown: mark the event, run the base handler, then dispatch. This runs for
   ''' every mouse movement over the control.
   ''' </summary>
   Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
      ' set dummy return value so that the base method does NOT call the OnClickEvent method
      VB6Utils.IgnoreThisEvent = "MouseMove"
      MyBase.OnMouseMove(e)
      ' dispatch the event for this and container controls
      VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
   End Sub

   ''' <summary>
   ''' Same three steps as OnMouseDown, for the button release.
   ''' </summary>
   Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
      ' set dummy return value so that the base method does NOT call the OnClickEvent method
      VB6Utils.IgnoreThisEvent = "MouseUp"
      MyBase.OnMouseUp(e)
      ' dispatch the event for this and container controls
      VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
   End Sub

   Public Event MouseEnter As VB6ByValMouseEventHandler

   Public Event MouseExit As VB6ByValMouseEventHandler

   ''' <summary>
   ''' Enter and leave do not set IgnoreThisEvent before the base call. They dispatch with True,
   ''' while down, move and up pass False; the events dispatched with True are the ones declared
   ''' with VB6ByValMouseEventHandler.
   ''' </summary>
   Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
      MyBase.OnMouseEnter(eventargs)
      ' dispatch the event for this and container controls
      VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
   End Sub

   ''' <summary>
   ''' The WinForms leave notification is dispatched under the VB6 event name "MouseExit", the name
   ''' of the event declared above.
   ''' </summary>
   Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
      MyBase.OnMouseLeave(eventargs)
      ' dispatch the event for this and container controls
      VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
   End Sub


   ''' <summary>
   ''' Declared so that VB6 handlers written for these events still compile. Nothing in this class
   ''' raises MarqueeCycleBegin, MarqueeCycleEnd or PictureFrameChanged.
   ''' </summary>
   <Obsolete("Unsupported event. This event will be never raised."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
   Public Shadows Event MarqueeCycleBegin As VB6EventHandler

   <Obsolete("Unsupported event. This event will be never raised."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
   Public Shadows Event MarqueeCycleEnd As VB6EventHandler

   <Obsolete("Unsupported event. This event will be never raised."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
   Public Shadows Event PictureFrameChanged As VB6EventHandler


   ' --- shared operators

   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSRibbon
      ' Extracts a VB6SSRibbon from a VB6Variant through the generic ConvertToType helper, so
      ' migrated code can assign a variant straight to a ribbon variable.
      Return VB6Variant.ConvertToType(Of VB6SSRibbon)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6SSRibbon) As VB6Variant
      ' The reverse conversion: wraps a ribbon in a VB6Variant through ConvertFromType, so a
      ' ribbon can be passed where a variant is expected.
      Return VB6Variant.ConvertFromType(Of VB6SSRibbon)(obj)
   End Operator

End Class
