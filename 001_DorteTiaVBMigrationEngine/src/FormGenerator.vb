Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library

''' <summary>
''' Generates the designer code for one project item, as VB.NET or C#, and its resource file.
''' Generating the code adds image entries to Resources, so GenerateResourceCode must run after
''' GenerateFormCode or it will miss them.
''' </summary>
Public Class FormGenerator
    ''' <summary>
    ''' Holds the values read from a VB6 font's sub-properties (Name, Size, Charset, Weight, Italic,
    ''' Strikethrough, Underline). It is stored in comp.Properties as a single value, and the
    ''' property assignment code recognizes it by its type.
    ''' </summary>
    Private Structure FontInfo
        Public Name As String
        Public Size As Single
        Public CharSet As Integer
        Public Bold As Boolean
        Public Italic As Boolean
        Public Underline As Boolean
        Public Strikethrough As Boolean
    End Structure

    Public ReadOnly ProjectItem As VBProjectItem
    Public ReadOnly Project As VBProject
    Public ReadOnly Solution As VBSolution
    Private ReadOnly Component As VBComponent
    Private ReadOnly Resources As ResourceDictionary
    Private ReadOnly Symbol As VBSymbol
    Private ReadOnly Name As String
    ''' <summary>
    ''' Bytes of the form's binary resource file. They are passed to support classes and to
    ''' ResourceUtils to convert binary property values.
    ''' </summary>
    Private ReadOnly FileBytes As Byte()
    Private ReadOnly KeepObsoleteProperties As Boolean
    ''' <summary>
    ''' Open generic type names with the arity suffix removed, ready to be combined with an element
    ''' type in emitted source.
    ''' </summary>
    Private ReadOnly ControlArrayClassName As String
    Private ReadOnly ControlArrayClassNameCS As String
    ''' <summary>
    ''' Empty until PrepareFormGeneration fills it, so every generation step that reads it must run
    ''' after that call.
    ''' </summary>
    Private AllComponents As List(Of VBComponent)
    ''' <summary>
    ''' Filled while scanning bound controls in GenerateFormCode(CS), then read by the field
    ''' declarations and by GenerateWinFormCode(CS). The scan must come first.
    ''' </summary>
    Private ReadOnly DataEnvironments As New List(Of String)

    ''' <summary>
    ''' C# counterpart of GenerateFormCode. The body is built first. GenerateWinFormCodeCS later
    ''' inserts the usings, namespace and class opening at position 0, so those end up in front of
    ''' everything appended here.
    ''' </summary>
    Public Function GenerateFormCodeCS() As String

        ' initialize control replacements
        PrepareFormGeneration()

        ' dump synthesized code into SBCode
        Dim code As New StringBuilder
        ' The static constructor code goes first, ahead of the default-instance region.
        AppendCode(code, CodeGenerator.GetStaticConstructorCodeCS(Me.ProjectItem))
        ' The emitted getter makes a new form when there is none or the previous one was disposed.
        ' Reading DefInstance after a form is closed therefore returns a fresh form, not the
        ' disposed one.
        AppendCode(code, "#region Default instance" & EOL & EOL _
                                    & VBT & "private static §0 _DefInstance;" & EOL & EOL _
                                    & VBT & "public static §0 DefInstance" & EOL _
                                    & VBT & "{" & EOL _
                                    & VBT & VBT & "get" & EOL _
                                    & VBT & VBT & "{" & EOL _
                                    & VBT & VBT & VBT & "if (_DefInstance == null || _DefInstance.IsDisposed)" & EOL _
                                    & VBT & VBT & VBT & VBT & "_DefInstance = new §0();" & EOL _
                                    & VBT & VBT & VBT & "return _DefInstance;" & EOL _
                                    & VBT & VBT & "}" & VBT & VBT & "set" & EOL _
                                    & VBT & VBT & "{" & EOL _
                                    & VBT & VBT & VBT & "_DefInstance = value;" & EOL _
                                    & VBT & VBT & "}" & EOL _
                                    & VBT & "}" & EOL & EOL _
                                    & "#endregion" & EOL & EOL, _
                                  ProjectItem.Symbol.NetName)

        ' generate the initialization of the Windows Form components
        If ProjectItem.UnsupportedBinaryProperties.Count > 0 Then
            ' Binary properties that could not be converted appear only as remarks inside their
            ' own region. No assignment is generated for them.
            AppendCode(code, "#region Unsupported properties" & EOL & EOL)
            For Each s As String In ProjectItem.UnsupportedBinaryProperties
                AppendCode(code, VBWarning.GetRemarkText(ProjectItem.Symbol, VB6WarningID.UnsupportedProperty, 1, s))
            Next
            AppendCode(code, EOL & "#endregion" & EOL & EOL)
        End If

        ' Holds statements that open recordsets. Each distinct statement is kept once, so a data
        ' member bound by several controls is opened a single time.
        Dim childControls As New List(Of String)
        For Each childComp As VBComponent In Component.GetChildComponents(False)
            Dim datasource As String = childComp.GetPropertyValue(Of String)("DataSource", "")
            Dim datamember As String = childComp.GetPropertyValue(Of String)("DataMember", "")
            ' All three checks are needed. A DataSource that is not a known DataEnvironment
            ' instance, or one without a DataMember, adds nothing here.
            If datasource.Length > 0 AndAlso datamember.Length > 0 AndAlso Project.DataEnvironmentInstances.ContainsKey(datasource) Then
                If Not DataEnvironments.Contains(datasource) Then
                    DataEnvironments.Add(datasource)
                End If

                ' For datasource "DE1" and datamember "Cmd" this produces "if
                ' (VB6Project.DE1_DefInstance.rsCmd.State == 0)
                ' VB6Project.DE1_DefInstance.Cmd();". The command runs only while State is 0.
                Dim sdchildcode As String = FormatCode("if (§3.§0§1.rs§2.State == 0)" & EOL _
                                                       & VBT & VBT & VBT & "§3.§0§1.§2();", datasource, "_DefInstance", datamember, "VB6Project")
                If Not childControls.Contains(sdchildcode) Then
                    childControls.Add(sdchildcode)
                End If

            End If
        Next

        AppendCode(code, "#region Windows Form Designer generated code" & EOL & EOL)

        ' The constructor does nothing but call InitializeComponents. That method is virtual, so a
        ' base class can call it again.
        AppendCode(code, VBT & "public §0() : base()" & EOL, Symbol.NetNameWithClassSuffix(Nothing))
        AppendCode(code, VBT & "{" & EOL)
        AppendCode(code, VBT & VBT & "// Create all controls and control arrays." & EOL)
        AppendCode(code, VBT & VBT & "InitializeComponents();" & EOL)
        AppendCode(code, VBT & "}" & EOL & EOL)
        AppendCode(code, VBT & "// This method wraps the call to InitializeComponent, but can be called from base class." & EOL)
        AppendCode(code, VBT & "protected override void InitializeComponents()" & EOL)
        AppendCode(code, VBT & "{" & EOL)
        ' ObjectIsInitializing stays true across InitializeComponent and the building of the
        ' control arrays. It is reset just before the method closes.
        AppendCode(code, VBT & VBT & "this.ObjectIsInitializing = true;" & EOL)

        ' The recordset-opening statements are placed ahead of InitializeComponent(), so they run
        ' before any control is created.
        If childControls.Count > 0 Then
            AppendCode(code, VBT & VBT & "// Open recordsets exposed by DataEnvironment objects bound to controls" & EOL)
            For Each s As String In childControls
                AppendCode(code, VBT & VBT & "§0;" & EOL, s)
            Next
        End If

        AppendCode(code, VBT & VBT & "InitializeComponent();" & EOL)

        ' if there are control arrays that are empty, delete them
        ' to ensure that they are not created
        If ProjectItem.ControlArrays.Count > 0 Then
            ' The arrays are built after InitializeComponent() because their constructor arguments
            ' are the control fields that it assigns.
            AppendCode(code, VBT & VBT & "// Initialize control arrays." & EOL)
            Dim emptyControlArrays As New List(Of String)
            For Each de As KeyValuePair(Of String, List(Of VBComponent)) In ProjectItem.ControlArrays
                Dim controlList As String = ""
                Dim controlTypeName As String = ""
                For Each comp As VBComponent In de.Value
                    ' Separators never go into the array constructor list, but they still count as
                    ' members of the array in ProjectItem.ControlArrays.
                    If comp.NetType Is GetType(ToolStripSeparator) Then
                        Continue For
                    End If
                    If controlList.Length > 0 Then
                        controlList &= ", "
                    End If
                    controlList &= comp.NetName
                    ' The element type comes from the last non-separator member, so all members
                    ' are expected to share one type.
                    controlTypeName = comp.NetTypeName
                Next
                ' skip empty control arrays or control arrays of unknown type
                If controlTypeName.Length = 0 Then
                    emptyControlArrays.Add(de.Key)
                Else
                    Dim controlArrayName As String = GetControlArrayName(de.Key, de.Value(0))
                    AppendCode(code, VBT & VBT & "this.§0 = new §1<§2>(§3);" & EOL, controlArrayName, ControlArrayClassNameCS, controlTypeName, controlList)
                End If
            Next
            ' The removal is deferred because changing the dictionary while the For Each above
            ' enumerates it would throw.
            For Each s As String In emptyControlArrays
                ProjectItem.ControlArrays.Remove(s)
            Next
        End If

        ' close the method
        AppendCode(code, VBT & VBT & "this.ObjectIsInitializing = false;" & EOL)

        ' in case the startup object is an MDI child but not the FIRST form of the MDI child,
        ' then show it automatically
        If Component.NetType Is GetType(VB6MdiForm) AndAlso Project.StartupMdiChild.Length > 0 Then
            AppendCode(code, VBT & "// Automatically display the MDI child that was the startup form in the original VB6 application" & EOL _
                             & VBT & VBT & "§0 childForm = new §0();" & EOL _
                             & VBT & VBT & "childForm.Show();" & EOL, Project.StartupMdiChild)
        End If

        AppendCode(code, VBT & "}" & EOL)

        ' generate the overridden Dispose method, which clean up the
        ' component list and executes the user's Dispose_Extra method
        AppendCode(code, VBT & "/// <summary>" & EOL)
        AppendCode(code, VBT & "/// Clean up any resources being used." & EOL)
        AppendCode(code, VBT & "/// </summary>" & EOL)
        AppendCode(code, VBT & "/// <param name=""disposing"">true if managed resources should be disposed; otherwise, false.</param>" & EOL)
        AppendCode(code, VBT & "protected override void Dispose(bool disposing)" & EOL)
        AppendCode(code, VBT & "{" & EOL)
        AppendCode(code, VBT & VBT & "if (disposing && (components != null))" & EOL)
        AppendCode(code, VBT & VBT & "{" & EOL)
        ' ClearDisposableFields() is emitted only for symbols that need their variables cleaned
        ' up.
        If Symbol.RequiresVariablesCleanUp Then
            AppendCode(code, VBT & VBT & VBT & VBT & "ClearDisposableFields();" & EOL)
        End If
        AppendCode(code, VBT & VBT & VBT & "components.Dispose();" & EOL)
        AppendCode(code, VBT & VBT & "}" & EOL)
        AppendCode(code, VBT & VBT & "base.Dispose(disposing);" & EOL)
        AppendCode(code, VBT & "}" & EOL & EOL)

        ' generate control array declarations
        For Each de As KeyValuePair(Of String, List(Of VBComponent)) In ProjectItem.ControlArrays
            Dim controlArrayName As String = GetControlArrayName(de.Key, de.Value(0))
            Dim typeName As String = de.Value(0).NetTypeName
            ' The separator is this situation is an undocumented nuance where single-line separators
            '	in VB map to ToolStripSeparators in VB.NET.	However, if a Menu Item Array contains
            '	multiple mapped separators, and SINGLE-line separators then the multi-line separator
            '	will show up as an issue of type VBWarningID.VB6MenuControlArray.
            '	To ensure that the VB.NET code compiles, we'll remap the separators to Menus.
            If typeName = GetType(ToolStripSeparator).FullName Then
                typeName = GetType(VB6Menu).FullName
            End If

            AppendCode(code, VBT & "public §0<§1> §2;" & EOL, ControlArrayClassNameCS, typeName, controlArrayName)

        Next

        ' generate the declarations that are contained in DesignerGenerated(End.Vb)
        For Each dataEnvName As String In DataEnvironments
            ' Declares a field named after the data environment, typed as its nested
            ' DesignTimeInstance class, e.g. "public DE1.DesignTimeInstance DE1;".
            AppendCode(code, VBT & "public §0.§1 §0;" & EOL, dataEnvName, "DesignTimeInstance")
        Next

        ' generate the windows form code
        GenerateWinFormCode(code)

        ' append final code and run replacements
        Return PostProcessCodeCS(GetSBString(code), ProjectItem.Symbol, False, True)

    End Function

    ''' <summary>
    ''' Emits the C# InitializeComponent and the field declarations. The order of the emitted blocks
    ''' decides creation order, layout suspension and the final z-order of the controls.
    ''' </summary>
    Private Sub GenerateWinFormCodeCS(ByVal code As StringBuilder)

        ' some definitions that are generated by the VS.NET designer
        code.Insert(0, FormatCode("using System.Drawing;" & EOL _
                                  & "using System.Windows.Forms;" & EOL _
                                  & "using DorteTia.VB6Library;" & EOL & EOL _
                                  & "namespace §2" & EOL _
                                  & "{" & EOL & EOL _
                                  & "partial class §0 : §1" & EOL _
                                  & "{" & EOL, Symbol.NetNameWithClassSuffix(Nothing), Component.NetType.FullName, Project.NetName))

        ' The container starts as null. Components whose constructors take an IContainer are
        ' passed "components" below, so they are disposed together with it.
        AppendCode(code, VBT & "/// <summary>" & EOL & " " & VBT & "/// " _
                         & "Required designer variable." & EOL & " " & VBT _
                         & "/// </summary>" & EOL & VBT & "private System.ComponentModel.IContainer components = null;" & EOL & EOL)
        GenerateControlVariables(code, AllComponents)
        AppendCode(code, VBT & "/// <summary>" & EOL)
        AppendCode(code, VBT & "/// " & "Required method for Designer support - do not modify" & EOL)
        AppendCode(code, VBT & "/// " & "the contents of this method with the code editor." & EOL)
        AppendCode(code, VBT & "/// </summary>" & EOL)
        AppendCode(code, VBT & "private void InitializeComponent()" & EOL & VBT & "{" & EOL)
        AppendCode(code, VBT & VBT & "this.components = new System.ComponentModel.Container();" & EOL)

        ' if the form has a resx file associated with it
        ' then define a resources variable to access it
        If Resources.Count > 0 OrElse ProjectItem.ResourceFileName <> "" Then
            ' The resources variable is declared only when resources already exist or a resx file
            ' name is set. Image and property-bag assignments emitted later read from it.
            AppendCode(code, " " & VBT & VBT & "System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(§0));" & EOL, Symbol.NetName)
        End If

        ' insert serialized code for each component
        For Each comp As VBComponent In AllComponents
            Dim containerName As String = ""
            ' Types with a constructor that takes an IContainer are created with "components" as
            ' the argument. All others get an empty argument list, e.g. "new
            ' System.Windows.Forms.Button()".
            If comp.NetType IsNot Nothing AndAlso comp.NetType.GetConstructor(New Type() {GetType(IContainer)}) IsNot Nothing Then
                containerName = "components"
            End If
            AppendCode(code, VBT & VBT & "§0 = new §1(§2);" & EOL, comp.GetNetName, comp.NetTypeName, containerName)
        Next

        For Each dataEnvName As String In DataEnvironments
            AppendCode(code, VBT & VBT & "this.§0 = new §0.§1();" & EOL, dataEnvName, "DesignTimeInstance")
        Next

        ' Layout is suspended, then BeginInit is called, for every component before any property
        ' is set. EndInit and ResumeLayout are emitted at the end, in the same component order.
        For Each comp As VBComponent In AllComponents
            If comp.RequiresSuspendLayout Then
                AppendCode(code, VBT & VBT & "§0.SuspendLayout();" & EOL, comp.GetNetName)
            End If
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresBeginInit Then
                AppendCode(code, VBT & VBT & "((System.ComponentModel.ISupportInitialize)§0).BeginInit();" & EOL, comp.GetNetName)
            End If
        Next

        AppendCode(code, VBT & VBT & "this.SuspendLayout();" & EOL)

        ' Each component gets its property assignments and then its event hookups. The form itself
        ' comes last.
        For Each comp As VBComponent In AllComponents
            GeneratePropertyInitializationCS(code, comp)
            GenerateEventDelegatesCS(code, comp)
        Next

        ' generate properties for the form itself
        GeneratePropertyInitializationCS(code, Component)
        GenerateEventDelegatesCS(code, Component)
        code.AppendLine()

        ' Controls are added to their parents only after every property has been set.
        GenerateAddChildControlsCS(code, Component)

        ' Support classes are looked up by NetWrapperType here, while PrepareFormGeneration looks
        ' them up by NetType. An exception from one support class is swallowed, and that control
        ' then adds no epilogue.
        For Each comp As VBComponent In AllComponents
            ' call the EpilogueCode method for each 
            Dim suppClass As Type = Nothing
            If TranslateHelpers.VB6ControlSupportTypes.TryGetValue(comp.NetWrapperType, suppClass) Then
                Dim support As VB6ObjectSupportBase = CreateSupportObject(suppClass)
                Dim controlName As String = comp.GetNetName
                Try
                    ' generating of Epilogue code (if defined)
                    Dim sic As New ControlSupportInfo(comp, Component, controlName, FileBytes, Resources, Symbol.Pragmas, Nothing)
                    AppendCode(code, support.GenerateEpilogueCode(sic))
                Catch ex As Exception
                End Try
            End If
        Next


        ' the controls in the AlignXxxx are treated differently, they must always be the first child
        ' and the dock property must be applied last
        Dim alignNoneControl As String = Nothing
        Dim alignTopComps As New List(Of VBComponent)
        Dim alignBottomComps As New List(Of VBComponent)
        Dim alignOtherComps As New List(Of VBComponent)
        ' A main menu is tracked alone, and a toolbar always counts as top-aligned whatever its
        ' Align says. Other controls are split only by Align "1" or "2", compared as strings with
        ' "0" as the default. Any other value is not repositioned.
        For Each comp As VBComponent In AllComponents
            Dim alignValue As String = comp.GetPropertyValue(Of String)("Align", "0")
            If comp.NetType Is GetType(VB6MainMenu) Then
                alignNoneControl = comp.NetName
            ElseIf comp.NetType Is GetType(VB6Toolbar) Then
                alignTopComps.Add(comp)
            ElseIf alignValue = "1" Then
                alignOtherComps.Add(comp)
            ElseIf alignValue = "2" Then
                alignBottomComps.Add(comp)
            End If
        Next

        ' sort components based on their TOP value, so they can be inserted in an order that
        ' is not dissimilar from the way they were displayed in the original VB6 form 
        ' (NOTE: the Z-order, infact, was not rigorously defined in VB6, as opposed to this code
        ' which ensures controls at upper positions are always found over the ones at lower positions)
        alignTopComps.Sort(AddressOf CompareControlsOnTopProperty)
        alignOtherComps.Sort(AddressOf CompareControlsOnTopProperty)
        alignBottomComps.Sort(AddressOf CompareControlsOnTopProperty)
        ' just for bottom comp, reverse the list because the property should be applied last
        alignBottomComps.Reverse()

        ' background controls are controls that were inserted at the first position
        ' in the VB6 form or user control, but not in the VB.NET one, because there
        ' could be non-control components mixed in, unlike the VB6 case
        For Each comp As VBComponent In ProjectItem.BackgroundComponents
            If Not comp.IsControl Then Continue For
            Dim ctrlName As String = comp.Symbol.NetName
            ' if the control is contained in a control array then use the control array name 
            If comp.CompanionComponent IsNot Nothing Then
                ' A control with a companion is positioned through the companion's name, not its
                ' own symbol name.
                ctrlName = comp.CompanionComponent.Name
            End If
            AppendCode(code, VBT & VBT & "this.Controls.SetChildIndex(this.§0, 0);" & EOL, ctrlName)
        Next

        If alignNoneControl IsNot Nothing Then
            AppendCode(code, VBT & VBT & "this.Controls.SetChildIndex(this.§0, 0);" & EOL, alignNoneControl)
        End If
        For Each comp As VBComponent In alignTopComps
            ' Controls in the background or foremost lists are skipped here, so they are
            ' positioned only by their own loops.
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            ' Two calls are emitted for each toolbar, one for the field §0 and one for the field
            ' §0_Control. Both must exist in the generated class.
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(this.§0, 0);" & EOL _
                       & VBT & VBT & "§1.Controls.SetChildIndex(this.§0_Control, 0);" & EOL, comp.NetName, comp.Container.GetNetName())
        Next
        For Each comp As VBComponent In alignOtherComps
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(this.§0, 0);" & EOL, comp.NetName, comp.Container.GetNetName())
        Next
        For Each comp As VBComponent In alignBottomComps
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(this.§0, 0);" & EOL, comp.NetName, comp.Container.GetNetName())
        Next

        ' foremost components are controls that have been overridden because there are components
        ' that have been mixed in with them
        For Each comp As VBComponent In ProjectItem.ForemostComponents
            If Not comp.IsControl Then Continue For
            Dim ctrlName As String = comp.Symbol.NetName
            ' if the control is contained in a control array then use the control array name 
            If comp.CompanionComponent IsNot Nothing Then
                ctrlName = comp.CompanionComponent.Name
            End If
            AppendCode(code, VBT & VBT & "this.Controls.SetChildIndex(this.§0, 0);" & EOL, ctrlName)
        Next

        ' EndInit calls follow the same component order as the BeginInit calls above.
        For Each comp As VBComponent In AllComponents
            If comp.RequiresBeginInit Then
                AppendCode(code, VBT & VBT & "((System.ComponentModel.ISupportInitialize) §0).EndInit();" & EOL, comp.GetNetName)
            End If
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresSuspendLayout Then
                AppendCode(code, VBT & VBT & "§0.ResumeLayout(false);" & EOL, comp.GetNetName)
            End If
        Next

        ' ResumeLayout(false) is followed by an explicit PerformLayout so the layout runs once,
        ' after all children and indices are in place.
        AppendCode(code, VBT & VBT & "this.ResumeLayout(false);" & EOL & _
                         VBT & VBT & "this.PerformLayout();" & EOL & _
                         VBT & "}" & EOL & EOL)
        AppendCode(code, "#endregion" & EOL & EOL)
        ' Closes the class and then the namespace opened by the block inserted at position 0.
        AppendCode(code, EOL & "}" & EOL & "}" & EOL)
    End Sub

    ''' <summary>
    ''' Fields are public for forms and private for other item kinds. "new " is added when the base
    ''' type already has an accessible member with the same name.
    ''' </summary>
    Private Sub GenerateControlVariablesCS(ByVal code As StringBuilder, ByVal compList As IEnumerable(Of VBComponent))
        Dim scope As String = IIF(ProjectItem.IsForm, "public ", "private ")
        For Each comp As VBComponent In compList
            Dim [withEvents] As String = IIF(comp.ExposesEvents, "WithEvents ", "")
            Dim [shadows] As String = IIF(CheckRequiresShadows(comp.NetName), "new ", "")
            AppendCode(code, VBT & "§0§1§4 §3;" & EOL, scope, [shadows], [withEvents], comp.NetName, comp.NetTypeName)
        Next
    End Sub

    ''' <summary>
    ''' Emits the assignments for one component. The order is: name, parent form, size and location,
    ''' Accept/Cancel button, then every remaining assignable property, then any custom serialized
    ''' code.
    ''' </summary>
    Private Sub GeneratePropertyInitializationCS(ByVal code As StringBuilder, ByVal comp As VBComponent)

        Dim controlName As String = comp.GetNetName

        ' insert intro code
        AppendCode(code, VBT & VBT & "//" & EOL & VBT & VBT & "// §0" & EOL & VBT & VBT & "//" & EOL, comp.NetName)

        ' Name is emitted only if the .NET type has a Name property. It is excluded right after,
        ' so the generic loop does not emit it again.
        If comp.NetType.GetProperty("Name") IsNot Nothing Then
            AppendCode(code, VBT & VBT & "§0.§1 = ""§2"";" & EOL, controlName, "Name", comp.NetName)
        End If

        ' ignore properties that are not settable
        comp.ExcludedProperties.Add("Name")
        ' Index is never assigned. Control array membership is expressed by the array constructors
        ' instead.
        comp.ExcludedProperties.Add("Index")

        ' Wrapper types that implement IVB6HasParentForm get a back reference to the form and
        ' their VB6 name in Name6.
        If GetType(IVB6HasParentForm).IsAssignableFrom(comp.NetWrapperType) Then
            AppendCode(code, VBT & VBT & "§0.ParentForm = this;" & EOL, controlName)
            AppendCode(code, VBT & VBT & "§0.Name6 = ""§1"";" & EOL, controlName, comp.NetName)
        End If

        ' get the code to be appended if the control has custom serialization code
        Dim sizeChangedCode As String = GetCustomSerializedCode(comp)

        ' add size and location
        Dim sizeLoc As Rectangle = GetSizeAndLocation(comp)
        ' Integer.MinValue marks "not known" (see GetSizeAndLocation). Size and location are
        ' checked separately because either one can be missing.
        If sizeLoc.Width > Integer.MinValue Then
            AppendCode(code, VBT & VBT & "§0.Size = new System.Drawing.Size(§1, §2);" & EOL, controlName, sizeLoc.Width, sizeLoc.Height)
        End If

        If sizeLoc.X > Integer.MinValue Then
            AppendCode(code, VBT & VBT & "§0.Location = new System.Drawing.Point(§1, §2);" & EOL, controlName, sizeLoc.X, sizeLoc.Y)
        End If

        ' process font properties
        Dim typeSymb As VBSymbol = EnsureComponentTypeSymbol(comp)
        ' The font sub-properties are merged into one FontInfo entry per font. Adding these to
        ' Properties sends them through the generic loop, where the FontInfo branch formats them.
        Dim fontProps As StringDictionary(Of Object) = GetFontProperties(comp, typeSymb)
        ' add these properties so they'll be set with the other ones
        comp.Properties.AddRange(fontProps)

        ' generate buttons that are mapped from others with a different control style
        If comp.IsPushButtonControl Then
            ' special case for buttons that behave as defaults
            If comp.GetPropertyValue(Of Boolean)("Default", False) Then
                ' Default and Cancel become form-level AcceptButton and CancelButton assignments.
                ' They are then excluded, because the button has no such properties.
                AppendCode(code, VBT & VBT & "this.AcceptButton = §0;" & EOL, controlName)
            End If
            If comp.GetPropertyValue(Of Boolean)("Cancel", False) Then
                AppendCode(code, VBT & VBT & "this.CancelButton = §0;" & EOL, controlName)
            End If
            ' don't map this property
            comp.ExcludedProperties.Add("Default")
            comp.ExcludedProperties.Add("Cancel")
        End If

        ' handle pragmas that tells that a property for the form must be written
        Dim addedProperties As List(Of String) = AddPropertiesByPragmas(comp)

        ' if the original VB6 property has a non-design default value, then apply it
        AssignDefaultPropertyValues(comp)

        ' now processes all properties not yet processed
        Dim translatedPropsDic As StringDictionary(Of String) = Nothing
        ' Each property is tried on its own. A failure is logged and the remaining properties are
        ' still emitted.
        For Each de As KeyValuePair(Of String, Object) In GetAssignableProperties(comp, addedProperties, translatedPropsDic)
            Dim propName As String = de.Key
            Dim propValue As Object = de.Value
            ' When no translation exists, the translated name is the VB6 name itself.
            Dim propTranslatedName As String = translatedPropsDic.GetValue(propName, propName)

            Try
                GeneratePropertyAssignment(code, comp, propName, propValue, propTranslatedName)
            Catch ex As Exception
                Solution.LogException(ParserMessageCategory.VBMisc, "Unable to assign §0.§1 property   (value=§2)", comp.Name, propName, propValue)
            End Try
        Next

        If sizeChangedCode IsNot Nothing Then
            AppendCode(code, sizeChangedCode, controlName)
        End If

    End Sub

    ''' <summary>
    ''' Formats one property value as C# source and appends the assignment. When the value ends up
    ''' empty or ends with "[]", no line is emitted.
    ''' </summary>
    Private Sub GeneratePropertyAssignmentCS(ByVal code As StringBuilder, ByVal comp As VBComponent,
                                            ByVal propName As String, ByVal propValue As Object, ByVal propTranslatedName As String)

        ' assign the property value, properly formatted
        Dim controlName As String = comp.GetNetName
        ' The type is looked up by the VB6 name first and by the translated name only if that
        ' fails.
        Dim propType As Type = comp.GetPropertyType(propName)
        If propType Is Nothing Then
            propType = comp.GetPropertyType(propTranslatedName)
        End If

        Dim propValueStr As String = "null"
        If propValue IsNot Nothing Then propValueStr = propValue.ToString

        ' add support for translated symbol (e.g. txtCaption.Enabled -> Visible)
        Dim propSymb As VBSymbol
        ' The name takes the spelling used by the type's symbol. If the translated name matches it
        ' per EqualStrings, that spelling is used for the translated name too.
        If comp.Symbol IsNot Nothing AndAlso comp.Symbol.TypeSymbol IsNot Nothing Then
            propSymb = comp.Symbol.TypeSymbol.Symbols(propName)
            If propSymb IsNot Nothing Then
                propName = propSymb.Name
            End If
            If EqualStrings(propName, propTranslatedName) Then
                propTranslatedName = propName
            End If
        End If

        ' special properties first
        If propName = "ToolTipText" Then
            If propValueStr = "" Then
                Exit Sub
            End If
            AppendCode(code, VBT & VBT & "this.ToolTip1.SetToolTip(§0, §1);" & EOL, controlName, EmbedInQuotesCS(propValueStr))
            ' there are cases (e.g. VB.Line Visible) where setting the tooltiptext doesn't imply we don't
            ' need to assign the native property
            If Not comp.MustSerializeProperty(propName) Then
                Exit Sub
            End If
        ElseIf propName = "IMEMode" AndAlso comp.NetType IsNot Nothing AndAlso comp.NetType.IsSubclassOf(GetType(Control)) Then
            Dim value As Integer = 0
            If Integer.TryParse(propValue, value) Then propValueStr = "System.Windows.Forms.ImeMode." & System.Enum.GetName(GetType(ImeMode), value)
        End If

        ' check for null (as in property not found)
        If propType Is Nothing Then
            If comp.NetType Is ExternalObjectsHelpers.DefaultUserControlType Then
                'check for enum
                Dim wrapperPropSymb As VBSymbol = comp.Symbol.Symbols(propName)
                Dim enumStrValSet As Boolean = False
                If wrapperPropSymb IsNot Nothing Then
                    Dim typeSym As VBSymbol = wrapperPropSymb.EvalTypeSymbol(ProjectItem)
                    If typeSym.Kind = SymbolKind.Enum Then
                        propValueStr = FormatCode("(§0)§1", typeSym.FullName, propValueStr)
                        enumStrValSet = True
                    End If
                End If

                Dim childFormTypeSymb As VBSymbol = ProjectItem.FindTypeSymbol(comp.TypeName, Nothing)
                If Not enumStrValSet AndAlso childFormTypeSymb IsNot Nothing Then
                    wrapperPropSymb = childFormTypeSymb.Symbols(propName)
                    If wrapperPropSymb Is Nothing Then
                        wrapperPropSymb = childFormTypeSymb.Symbols(propTranslatedName)
                    End If
                    If wrapperPropSymb IsNot Nothing Then
                        Dim typeSym As VBSymbol = wrapperPropSymb.EvalTypeSymbol(ProjectItem)
                        If typeSym.Kind = SymbolKind.Enum Then
                            propValueStr = FormatCode("(§0)§1", typeSym.FullName, propValueStr)
                        End If
                    End If
                End If
            End If
        ElseIf propType Is GetType(String) Then
            ' Plain strings are quoted. Values of unknown type fall through unchanged.
            propValueStr = EmbedInQuotesCS(propValueStr)
        ElseIf propType Is GetType(Char) Then
            If String.IsNullOrEmpty(propValueStr) Then
                propValueStr = "(char)0"
            Else
                propValueStr = "(char)" & AscW(propValueStr(0)).ToString()
            End If

        ElseIf propType Is GetType(Boolean) Then

            ' C# needs lowercase literals, e.g. "True" becomes "true".
            propValueStr = CBool(propValue).ToString().ToLower()
        ElseIf propType Is GetType(Single) Then
            ' Single values get a cast prefix, e.g. "12.5" becomes "(float)12.5".
            propValueStr = "(float)" & propValueStr
        ElseIf propType Is GetType(Keys) Then
            propValueStr = VB6ShortcutToNetKeys(propValueStr)
        ElseIf IsColorType(propType) Then
            ' The VB type suffix is dropped and VB hex becomes C# hex, e.g. "&HFF00&" becomes
            ' "0xFF00" before it is wrapped in FromOleColor.
            If EndsWithAnyOf(propValueStr, "%", "&") Then
                propValueStr = DeleteFromEnd(propValueStr, 1)
            End If
            If propValueStr.StartsWith("&H") Then
                propValueStr = "0x" & propValueStr.Substring(2)
            End If
            propValueStr = FormatString("§h.FromOleColor(§0)", propValueStr)
        ElseIf propType.IsEnum Then
            ' special format for enum values
            Dim enumFullName As String = propType.FullName.Replace("+", ".")
            Dim enumName As String = System.Enum.GetName(propType, CInt(propValue))
            If Not String.IsNullOrEmpty(enumName) Then
                propValueStr = FormatCode("§0.§1", enumFullName, enumName)
            Else
                propValueStr = FormatCode("((§1) §0)", propValue, enumFullName)
            End If
        ElseIf propType Is GetType(Short) OrElse propType Is GetType(Integer) Then
            ' remove suffixes
            If EndsWithAnyOf(propValueStr, "%", "&") Then
                propValueStr = DeleteFromEnd(propValueStr, 1)
            End If

            ' hex constants should be converted to C# syntax
            If propValueStr.StartsWith("&H") Then
                propValueStr = "0x" & propValueStr.Substring(2)
            End If

        ElseIf propType Is GetType(Single) OrElse propType Is GetType(Double) Then
            ' remove the digit group separator and set dot as decimal separator
            propValueStr = propValueStr.Replace(",", ".")

        ElseIf propType Is GetType(Dictionary(Of String, Object)) OrElse propType Is GetType(VB6PropertyBag) Then
            ' same can be said with Dictionary(Of String,object) or VB6PropertyBag
            Dim propFullName As String = IIF(comp Is ProjectItem.Component, "$this", comp.NetName) & "." & propName
            If Resources.ContainsKey(propFullName) Then
                propValueStr = FormatString("(System.Collections.Generic.Dictionary<string, object>)resources.GetObject(""§0"")", propFullName)
            Else
                propValueStr = "null"
            End If

        ElseIf propType Is GetType(DateTime) Then
            ' special case for dates
            Dim propDate As DateTime
            ' A "#...#" literal is parsed without the delimiters. If parsing fails, no assignment
            ' is emitted.
            If IsDelimitedString(propValueStr, "#") Then
                If Not DateTime.TryParse(propValueStr.Substring(1, propValueStr.Length - 2), propDate) Then
                    ' format is not correct:  skip
                    Exit Sub
                End If
            ElseIf Regex.IsMatch(propValueStr, "^\d+$") Then
                ' note that this doesn't include negative numbers
                propDate = New DateTime(599264352000000000L).AddDays(CInt(propValueStr))
            End If

            ' Year through millisecond are all emitted, so the time of day is kept.
            propValueStr = FormatCode("new System.DateTime(§0, §1, §2, §3, §4, §5, §6)",
                                      propDate.Year, propDate.Month, propDate.Day, propDate.Hour, propDate.Minute,
                                      propDate.Second, propDate.Millisecond)

        ElseIf TypeOf propValue Is FontInfo Then
            ' special case for font
            Dim font As FontInfo = CType(propValue, FontInfo)
            Dim styles As String = ""
            If font.Bold Then styles &= " | System.Drawing.FontStyle.Bold"
            If font.Italic Then styles &= " | System.Drawing.FontStyle.Italic"
            If font.Strikethrough Then styles &= " | System.Drawing.FontStyle.Strikeout"
            If font.Underline Then styles &= " | System.Drawing.FontStyle.Underline"
            If styles.Length > 0 Then
                styles = styles.Substring(3)
            Else
                styles = "System.Drawing.FontStyle.Regular"
            End If
            ' For example, Arial, size 10, charset 0 and no style gives new
            ' System.Drawing.Font("Arial", 10F, System.Drawing.FontStyle.Regular,
            ' System.Drawing.GraphicsUnit.Point, 0).
            propValueStr = FormatCode("new System.Drawing.Font(""§0"", §1F, §2, System.Drawing.GraphicsUnit.Point, §3)",
                             font.Name, font.Size, styles, font.CharSet)
        ElseIf GetType(System.ComponentModel.Component).IsAssignableFrom(propType) AndAlso TypeOf propValue Is VBComponent Then
            Dim compRef As VBComponent = CType(propValue, VBComponent)
            propValueStr = compRef.GetNetName
        ElseIf GetType(System.ComponentModel.Component).IsAssignableFrom(propType) AndAlso TypeOf propValue Is String Then
            propValueStr = VBComponent.GetNetControlName(propValueStr)

        ElseIf GetType(Image).IsAssignableFrom(propType) OrElse propType Is GetType(Icon) Then
            ' assign picture and icon properties -- in .NET, setting the Image or Icon properties in the designer code
            ' has no effect: they are overridden by the PropertyInfo code generated ad assembly level
            ' by the Managed Resource Generator

            Dim data As Byte() = propValue
            Dim propFullName As String = IIF(comp Is ProjectItem.Component, "$this", comp.NetName) & "." & propName
            data = ConvertImageBytes(data, propType)
            Dim res As New VBResource(propFullName, data, propType, Nothing, Nothing)

            If res.Value IsNot Nothing AndAlso res.Value.Length > 0 Then
                Resources.Add(propFullName, res)
                ' generate resource name with indexer, to assign the value immediately AFTER the control was added to the control array
                propValueStr = FormatString("((§1) resources.GetObject(""§0""))", propFullName, propType.FullName)
            Else
                propValueStr = "null"
            End If

            ' handling of control reference type (they are controls, but are defined as Object)
        ElseIf propType Is GetType(Object) AndAlso Project.DataEnvironmentInstances.ContainsKey(propValueStr) Then
            ' do nothing, code is already set -- this is a reference to a data environment object

        ElseIf PropertyIsControlReference(comp, propName, propType) Then

            ' the control name is expected to be a control BY DEFINITION
            Dim refComp As VBComponent = Component.GetChildComponent(propValueStr, True)
            If refComp Is Nothing Then
                propValueStr = ""
            Else
                propValueStr = refComp.GetNetName
            End If

        ElseIf propType Is GetType(Object) AndAlso IsAnyOf(propName, "Tag") Then
            propValueStr = RenderConstantValue(propValue)

            ' catch all (quoted) strings with spaces and date literals
        ElseIf Not IsDelimitedString(propValueStr, """", "#") AndAlso propValueStr.IndexOfAny({" "c, "\"c}) >= 0 Then
            propValueStr = EmbedInQuotesCS(propValueStr)
        ElseIf propType Is GetType(Object) AndAlso Not Regex.IsMatch(propValueStr, "^\p{L}[\p{L}\d_]*$", RegexOptions.IgnoreCase) Then
            propValueStr = RenderConstantValueCS(propValue)

        End If

        ' check that the value is valid
        If propValueStr.EndsWith("[]") Then
            ' empty array -- this is just a warning because VB6 may serialize a variant array in the form data
            If VB6SpecialMethods.ConditionalBreak(1) Then Stop

        ElseIf propValueStr.Length > 0 Then
            AppendCode(code, VBT & VBT & "§0.§1 = §2;" & EOL, controlName, propTranslatedName, propValueStr)
        End If

    End Sub

    ''' <summary>
    ''' Wires each event handler sub of the project item to the event of this component, writing one
    ''' "+=" line per matching sub.
    ''' </summary>
    Private Sub GenerateEventDelegatesCS(ByVal code As StringBuilder,
                                         ByVal comp As VBComponent)
        ' generate event delegate binding this VB6 component, if the source exists
        For Each s As VBSymbol In ProjectItem.Symbol.Symbols
            If s.Kind <> SymbolKind.Sub Then Continue For
            If Not s.Name.Contains("_") Then Continue For
            Dim eventName As String = Nothing
            Dim eventProcName As String = ProjectItem.FindEventSourceName(s, eventName, False)
            If eventProcName Is Nothing Then Continue For
            Dim event2SourceSymbol As VBSymbol = Nothing
            Dim eventSourceNetName As String = Nothing
            Dim sourceTypeName As String = comp.TypeName
            ' For form-like types the source part must equal the type name without its "VB."
            ' prefix, e.g. "Form_Load" for "VB.Form", and the event is attached to base. Other
            ' components must match by their own name.
            If IsAnyOf(sourceTypeName, "VB.Form", "VB.MDIForm", "VB.UserControl", "VB.UserDocument", "VB.PropertyPage") Then
                If Not EqualStrings(eventProcName, comp.TypeName.Substring(3)) Then Continue For
                event2SourceSymbol = ProjectItem.FindSymbol(comp.TypeName, Nothing, False, Nothing, "")
                eventSourceNetName = "base"
            Else
                If Not EqualStrings(eventProcName, comp.Name) Then Continue For
                event2SourceSymbol = comp.Symbol.EvalTypeSymbol(ProjectItem)
                eventSourceNetName = "this." & comp.NetName
            End If

            ' add delegate, if the source symbol was verified during the symbol validation stage
            Dim eventSymb As VBSymbol = Nothing
            Dim delegateFullName As String = Nothing

            ' check if the method is one of the events exposed by the source
            eventSymb = event2SourceSymbol.GetChildEventSymbol(eventName)
            If eventSymb Is Nothing Then
                Continue For
            End If

            ' The VB6 event name is replaced by its .NET name before the reflection lookup and the
            ' emitted line.
            eventName = event2SourceSymbol.TranslateEvent(eventName, True)

            ' we must find the event in the class (typically the containing form) or, if not
            ' found there, in the base classes or implemented interfaces
            Dim baseType As Type = TryCast(event2SourceSymbol.Value, Type)
            If baseType IsNot Nothing Then
                Dim evInfo As EventInfo = baseType.GetEvent(eventName, BindingFlags.IgnoreCase Or BindingFlags.Public _
                                                                Or BindingFlags.Instance)
                If evInfo Is Nothing Then Continue For
                delegateFullName = evInfo.EventHandlerType.FullName.Replace("+", ".")
            ElseIf Not Solution.EventDelegates.TryGetValue(eventSymb, delegateFullName) Then
                Dim refTypeName As String = Nothing
                delegateFullName = ProjectItem.GetEventDelegateName(eventSymb, True, False, refTypeName)
                delegateFullName = refTypeName & "." & delegateFullName
                Solution.EventDelegates.Add(eventSymb, delegateFullName)
            End If
            ' For example: "this.Command1.Click += new System.EventHandler(this.Command1_Click);".
            AppendCode(code, VBT & VBT & "§0.§1 += new §2(this.§3);" & EOL, eventSourceNetName, eventName, delegateFullName, s.NetName)
        Next

    End Sub

    ''' <summary>
    ''' Emits the statements that add each child to its parent, recursing through the dispatcher for
    ''' grandchildren.
    ''' </summary>
    Private Sub GenerateAddChildControlsCS(ByVal code As StringBuilder, ByVal comp As VBComponent)

        ' list of child controls that are aligned to now sides -- these must be added in the proper sequence
        ' to preserve the Z-order
        Dim toppedComps As New List(Of VBComponent)
        ' Docked controls are held back. Non-control children become menu Items under a main menu
        ' and DropDownItems under a menu. Any other non-control child is not added.
        For Each childComp As VBComponent In comp.Components
            If childComp.IsControl AndAlso childComp.GetPropertyValue(Of Integer)("Align", 0) <> 0 Then
                toppedComps.Add(childComp)
            ElseIf childComp.IsControl Then
                AppendCode(code, VBT & VBT & "§0.Controls.Add(§1);" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            ElseIf comp.NetType Is GetType(VB6MainMenu) Then
                AppendCode(code, VBT & VBT & "§0.Items.Add(§1);" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            ElseIf comp.NetType Is GetType(VB6Menu) Then
                AppendCode(code, VBT & VBT & "§0.DropDownItems.Add(§1);" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            End If
        Next

        ' sort docked controls by their Top property, and insert the controls in this order
        ' to preserve the Z-order
        toppedComps.Sort(AddressOf CompareControlsOnTopProperty)

        For Each childComp As VBComponent In toppedComps
            AppendCode(code, VBT & VBT & "§0.Controls.Add(§1);" & EOL, comp.GetNetName, childComp.NetName)
            GenerateAddChildControls(code, childComp)
        Next

    End Sub

    Public Sub New(ByVal projectItem As VBProjectItem)
        Me.ProjectItem = projectItem
        Me.Project = Me.ProjectItem.Project
        Me.Solution = Me.ProjectItem.Solution
        Me.Component = Me.ProjectItem.Component
        Me.Resources = Me.ProjectItem.Resources
        Me.Symbol = Me.ProjectItem.Symbol
        Me.Name = Me.ProjectItem.Name
        Me.FileBytes = Me.ProjectItem.ResourceFileBytes

        ' default class of the VB6 control arrays
        Me.ControlArrayClassName = GetType(VB6ControlArray(Of VB6Label)).FullName
        Me.ControlArrayClassName = Me.ControlArrayClassName.Remove(Me.ControlArrayClassName.IndexOf("`"c))
        Me.ControlArrayClassNameCS = GetType(VB6ControlArrayCS(Of VB6Label)).FullName
        Me.ControlArrayClassNameCS = Me.ControlArrayClassNameCS.Remove(Me.ControlArrayClassNameCS.IndexOf("`"c))

        ' Read once. When true, PrepareFormGeneration does not exclude obsolete properties.
        Me.KeepObsoleteProperties = Me.ProjectItem.Symbol.GetBooleanPragma("keepobsoleteproperties")
    End Sub

    ''' <summary>
    ''' Builds the VB.NET designer code for the item, or hands off to the C# version. It runs the
    ''' same steps as GenerateFormCodeCS, in the same order.
    ''' </summary>
    Public Function GenerateFormCode() As String

        If TranslateHelpers.UseCSharp Then
            Return GenerateFormCodeCS()
        End If

        ' initialize control replacements
        PrepareFormGeneration()

        ' dump synthesized code into SBCode
        Dim code As New StringBuilder
        AppendCode(code, CodeGenerator.GetStaticConstructorCode(Me.ProjectItem))

        ' generate the initialization of the Windows Form components
        If ProjectItem.UnsupportedBinaryProperties.Count > 0 Then
            AppendCode(code, "#Region ""Unsupported properties""" & EOL & EOL)
            For Each s As String In ProjectItem.UnsupportedBinaryProperties
                AppendCode(code, VBWarning.GetRemarkText(ProjectItem.Symbol, VB6WarningID.UnsupportedProperty, 1, s))
            Next
            AppendCode(code, EOL & "#End Region" & EOL & EOL)
        End If

        Dim childControls As New List(Of String)
        For Each childComp As VBComponent In Component.GetChildComponents(False)
            Dim datasource As String = childComp.GetPropertyValue(Of String)("DataSource", "")
            Dim datamember As String = childComp.GetPropertyValue(Of String)("DataMember", "")
            If datasource.Length > 0 AndAlso datamember.Length > 0 AndAlso Project.DataEnvironmentInstances.ContainsKey(datasource) Then
                If Not DataEnvironments.Contains(datasource) Then
                    DataEnvironments.Add(datasource)
                End If

                ' For "DE1" and "Cmd" this gives "If DE1_DefInstance.rsCmd.State = 0 Then
                ' DE1_DefInstance.Cmd()". Unlike the C# form, there is no project qualifier.
                Dim sdchildcode As String = FormatCode("If §0§1.rs§2.State = 0 Then §0§1.§2()", datasource, "_DefInstance", datamember)
                If Not childControls.Contains(sdchildcode) Then
                    childControls.Add(sdchildcode)
                End If

            End If
        Next

        AppendCode(code, "#Region ""Windows Form Designer generated code """ & EOL & EOL)

        AppendCode(code, VBT & "<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()" & EOL & VBT & VBT & "MyBase.New()" & EOL)
        AppendCode(code, VBT & VBT & "'Create all controls and control arrays." & EOL)
        AppendCode(code, VBT & VBT & "InitializeComponents()" & EOL)
        AppendCode(code, VBT & "End Sub" & EOL & EOL)
        AppendCode(code, VBT & "' This method wraps the call to InitializeComponent, but can be called from base class." & EOL)
        AppendCode(code, VBT & "<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()" & EOL)
        AppendCode(code, VBT & VBT & "Me.ObjectIsInitializing = True" & EOL)

        If childControls.Count > 0 Then
            AppendCode(code, VBT & VBT & "' Open recordsets exposed by DataEnvironment objects bound to controls" & EOL)
            For Each s As String In childControls
                AppendCode(code, VBT & VBT & "§0" & EOL, s)
            Next
        End If

        AppendCode(code, VBT & VBT & "InitializeComponent()" & EOL)

        ' if there are control arrays that are empty, delete them
        ' to ensure that they are not created
        If ProjectItem.ControlArrays.Count > 0 Then
            AppendCode(code, VBT & VBT & "' Initialize control arrays." & EOL)
            Dim emptyControlArrays As New List(Of String)
            For Each de As KeyValuePair(Of String, List(Of VBComponent)) In ProjectItem.ControlArrays
                Dim controlList As String = ""
                Dim controlTypeName As String = ""
                For Each comp As VBComponent In de.Value
                    If comp.NetType Is GetType(ToolStripSeparator) Then
                        Continue For
                    End If
                    If controlList.Length > 0 Then
                        controlList &= ", "
                    End If
                    controlList &= comp.NetName
                    controlTypeName = comp.NetTypeName
                Next
                ' skip empty control arrays or control arrays of unknown type
                If controlTypeName.Length = 0 Then
                    emptyControlArrays.Add(de.Key)
                Else
                    Dim controlArrayName As String = GetControlArrayName(de.Key, de.Value(0))
                    AppendCode(code, VBT & VBT & "Me.§0 = New §1(Of §2)(§3)" & EOL, controlArrayName, ControlArrayClassName, controlTypeName, controlList)
                End If
            Next
            For Each s As String In emptyControlArrays
                ProjectItem.ControlArrays.Remove(s)
            Next

        End If

        ' close the method
        AppendCode(code, VBT & VBT & "Me.ObjectIsInitializing = False" & EOL)
        AppendCode(code, VBT & "End Sub" & EOL & EOL)

        ' in case the startup object is an MDI child but not the FIRST form of the MDI child,
        ' then show it automatically
        If Component.NetType Is GetType(VB6MdiForm) AndAlso Project.StartupMdiChild.Length > 0 Then
            ' In VB the startup child is shown from a Load handler through its default instance,
            ' while the C# path creates a new instance inside InitializeComponents.
            AppendCode(code, VBT & "' Automatically display the MDI child that was the startup form in the original VB6 application" & EOL _
                             & VBT & "Private Sub §0_Load() Handles Me.Load" & EOL _
                             & VBT & VBT & "' note that we must use the default instance, to ensure other forms can correctly reference it" & EOL _
                             & VBT & VBT & "§1.Show()" & EOL _
                             & VBT & "End Sub" & EOL & EOL, Component.Name, Project.StartupMdiChild)
        End If

        ' generate the overridden Dispose method, which clean up the
        ' component list and executes the user's Dispose_Extra method
        AppendCode(code, VBT & "'Form overrides dispose to clean up the component list." & EOL)
        ' Finally makes sure MyBase.Dispose runs even when clearing fields or disposing components
        ' throws.
        AppendCode(code, VBT & "<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)" & EOL)
        AppendCode(code, VBT & VBT & "Try" & EOL)
        AppendCode(code, VBT & VBT & VBT & "If disposing Then" & EOL)
        If Symbol.RequiresVariablesCleanUp Then
            AppendCode(code, VBT & VBT & VBT & VBT & "ClearDisposableFields()" & EOL)
        End If
        AppendCode(code, VBT & VBT & VBT & VBT & "If components IsNot Nothing Then components.Dispose()" & EOL)
        AppendCode(code, VBT & VBT & VBT & "End If" & EOL)
        AppendCode(code, VBT & VBT & "Finally" & EOL _
                       & VBT & VBT & VBT & "MyBase.Dispose(disposing)" & EOL _
                       & VBT & VBT & "End Try" & EOL _
                       & VBT & "End Sub" & EOL & EOL)

        ' generate control array declarations
        For Each de As KeyValuePair(Of String, List(Of VBComponent)) In ProjectItem.ControlArrays
            Dim controlArrayName As String = GetControlArrayName(de.Key, de.Value(0))
            Dim typeName As String = de.Value(0).NetTypeName
            ' The separator is this situation is an undocumented nuance where single-line separators
            '	in VB map to ToolStripSeparators in VB.NET.	However, if a Menu Item Array contains
            '	multiple mapped separators, and SINGLE-line separators then the multi-line separator
            '	will show up as an issue of type VBWarningID.VB6MenuControlArray.
            '	To ensure that the VB.NET code compiles, we'll remap the separators to Menus.
            If typeName = GetType(ToolStripSeparator).FullName Then
                typeName = GetType(VB6Menu).FullName
            End If
            AppendCode(code, VBT & "Public §0 As §1(Of §2)" & EOL, controlArrayName, ControlArrayClassName, typeName)
        Next

        ' generate the declarations that are contained in DesignerGenerated(End.Vb)
        For Each dataEnvName As String In DataEnvironments
            ' Declared WithEvents, so handlers can use Handles clauses on the data environment.
            AppendCode(code, VBT & "Public WithEvents §0 As §0.§1" & EOL, dataEnvName, "DesignTimeInstance")
        Next

        ' generate the windows form code
        GenerateWinFormCode(code)

        ' append final code and run replacements
        Return PostProcessCode(GetSBString(code), ProjectItem.Symbol, False, True)

    End Function

    Private Sub PrepareFormGeneration()

        ' exclude some unsettable properties
        Component.ExcludedProperties.Add("LockControls")

        ' list of all child components, including those that are mapped to non-control types
        Dim allChildComps As List(Of VBComponent) = Component.GetChildComponents(True)

        ' add the picture image as a child component, when necessary
        ' new components to be added to the container
        Dim addedComps As New List(Of VBComponent)
        For Each comp As VBComponent In allChildComps
            ' A component without a .NET type only triggers a conditional break. It is still
            ' processed.
            If comp.NetType Is Nothing AndAlso VB6SpecialMethods.ConditionalBreak(1) Then
                Stop
            End If

            ' use the full namespace of the UserControl instead of only the first part
            ' (the name of the project in the original VB6 app)
            If comp.NetType Is GetType(VB6UserControl) Then
                Dim typesListSplit() As String = comp.TypeName.Split("."c)
                Dim ownerProject As VBProject = Me.Solution.GetProjectByName(typesListSplit(0))
                If ownerProject IsNot Nothing Then
                    typesListSplit(0) = ownerProject.NetName
                End If
                comp.NetTypeName = String.Join(".", typesListSplit)
                comp.RemoveProperty("Bindings")
            End If

            ' generate code for data conversion for combo and textboxes 
            Dim dataFormat As String = comp.GetPropertyValue(Of String)("DataFormat.Type", "")
            If dataFormat.Length > 0 Then
                ' create a custom property to remember this info
                Dim params() As String = {dataFormat,
                                        comp.GetPropertyValue(Of String)("DataFormat.Format", ""),
                                        comp.GetPropertyValue(Of String)("DataFormat.TrueValue", "True"),
                                        comp.GetPropertyValue(Of String)("DataFormat.FalseValue", "False"),
                                        comp.GetPropertyValue(Of String)("DataFormat.NullValue", ""),
                                        comp.GetPropertyValue(Of String)("DataFormat.FirstDayOfWeek", "0"),
                                        comp.GetPropertyValue(Of String)("DataFormat.FirstWeekOfYear", "0")}
                comp.Properties.Add("DataFormatValues", String.Join("°@°", params))
                ' exclude more properties
                comp.ExcludedProperties.AddRange({"DataFormat.Type", "DataFormat.Format", _
                                                  "DataFormat.TrueValue", "DataFormat.FalseValue", "DataFormat.NullValue", _
                                                  "DataFormat.FirstDayOfWeek", "DataFormat.FirstWeekOfYear", "DataFormat.LCID", _
                                                  "DataFormat.SubFormatType", "DataFormat.HaveTrueFalseNull"})
            End If

            Dim vb6SupportType As Type = Nothing
            ' check if control must be transformed
            If TranslateHelpers.VB6ControlSupportTypes.TryGetValue(comp.NetType, vb6SupportType) Then
                Dim support As VB6ObjectSupportBase = CreateSupportObject(vb6SupportType)
                Try
                    Dim sic As New ControlSupportInfo(comp, Component, Nothing, FileBytes, Resources, Symbol.Pragmas, allChildComps)
                    Dim newComps() As VBComponent = support.ParseProperties(sic)
                    If newComps IsNot Nothing Then
                        addedComps.AddRange(newComps)
                    End If
                Catch ex As Exception
                    Solution.LogException(ParserMessageCategory.VBMisc, "Unable to parse properties of §0", comp.Name)
                End Try
            End If
        Next

        ' add children to the parent component that contains them
        ' do it now, so the port lambda functions can perform their job
        If addedComps.Count > 0 Then
            ' copy the CompanionComponent from the background comp to the added one, so 
            ' ControlSupport classes can handle them as if they were controls
            For Each backComp As VBComponent In Component.GetChildComponents(False)
                If backComp.CompanionComponent IsNot Nothing Then
                    backComp.CompanionComponent.Container = backComp.Container
                End If
            Next
            For Each addedComp As VBComponent In addedComps
                ' Each added component is appended to the Components of the container it reports.
                addedComp.Container.Components.Add(addedComp)
            Next
        End If

        ' The list is read again, so components added above also have their binary properties
        ' converted.
        For Each comp As VBComponent In Component.GetChildComponents(True)

            If comp.NetType Is GetType(VB6Placeholder) Then Continue For

            'first add all property names to a dic to avoid problems with Properties.Remove
            'during the loop
            Dim toDeleteDic As New StringDictionary(Of String)
            Dim translatedProps As StringDictionary(Of String) = Nothing
            Dim ignoreMembersRegex As Regex = GetIgnoreMembersRegex(comp, translatedProps)

            For Each de As KeyValuePair(Of String, Object) In comp.Properties
                If de.Value Is Nothing Then Continue For

                ' check if they are Property Bag properties needing translation from file to embedded bytes
                Dim key As String = de.Key
                Dim value As String = de.Value.ToString

                'get the translated name as some properties to ignore may be translated
                If translatedProps.ContainsKey(key) Then
                    ' Format, obsolete and exclusion checks use the translated name, while the
                    ' ignore regex and exclusions are checked against both names.
                    key = translatedProps(key)
                End If

                ' A value counts as binary when it starts with Chr(8) or Chr(9), or when the
                ' property has a nonzero format. Obsolete .NET properties are not converted.
                If value.StartsWith(Chr(8)) OrElse value.StartsWith(Chr(9)) OrElse comp.GetPropertyFormat(key) <> 0 Then
                    Dim pi As PropertyInfo = comp.GetPropertyInfo(key)
                    If pi IsNot Nothing AndAlso Attribute.IsDefined(pi, GetType(ObsoleteAttribute)) Then Continue For

                    If ignoreMembersRegex IsNot Nothing Then
                        If ignoreMembersRegex.IsMatch(key) Then Continue For
                        If ignoreMembersRegex.IsMatch(de.Key) Then Continue For
                    End If

                    If comp.ExcludedProperties.Contains(key) Then Continue For
                    If comp.ExcludedProperties.Contains(de.Key) Then Continue For

                    ' Maps the VB6 name to the translated name that ReplaceBinaryProperty should
                    ' use.
                    toDeleteDic.Add(de.Key, key)
                End If
            Next

            For Each de As KeyValuePair(Of String, String) In toDeleteDic
                Dim propName As String = de.Key
                Dim translatedPropName As String = de.Value

                ' convert property and delete the boolean switch for this property
                If ResourceUtils.ReplaceBinaryProperty(comp, propName, FileBytes, VB6BinaryFormat.Default, translatedPropName) Then
                ElseIf VB6SpecialMethods.ConditionalBreak(1) Then
                    Stop
                End If
            Next
        Next

        ' move the image list down to the beginning

        ' get the list of child components to be added to the form
        AllComponents = Component.GetChildComponents(False)
        Dim index As Integer
        For index = 0 To AllComponents.Count - 1
            Dim comp As VBComponent = AllComponents(index)
            If comp.NetType Is GetType(VB6ImageList) Then
                ' RemoveAt plus Insert(0) keeps Count the same and leaves the next item at index +
                ' 1, so no item is skipped. Several image lists end in reverse of their found
                ' order.
                AllComponents.RemoveAt(index)
                AllComponents.Insert(0, comp)
            End If
        Next

        ' search for properties that are obsoleted in the .NET framework because they are replaced
        ' by similar ones (e.g. Label.TextAlign prop in .NET is a subset of the Label.Alignment VB6 property)
        If Not KeepObsoleteProperties Then
            ' Obsolete properties are excluded for the form and for each component, checking both
            ' the .NET type and the wrapper type.
            ExcludeObsoleteProperties(Component, Component.NetType)

            For Each comp As VBComponent In AllComponents
                ExcludeObsoleteProperties(comp, comp.NetType)

                ' add also the VB6 type if it is different from NetType
                If comp.NetWrapperType IsNot Nothing Then
                    ExcludeObsoleteProperties(comp, comp.NetWrapperType)
                End If
            Next
        End If

        ' change properties based on pragma changeproperty
        Dim cpPragmas As List(Of VBPragma) = Project.Symbol.GetChangePropertyPragmas
        cpPragmas.AddRange(Symbol.GetChangePropertyPragmas)
        For Each pragma As VBPragma In cpPragmas
            Dim propName As String = pragma.Arguments(0)
            Dim propValue As String = pragma.Arguments(1)
            ' Arguments are name, value, type regex and name regex. Both patterns are anchored and
            ' case-insensitive, and the name pattern is matched against NameAndIndex.
            Dim typeRegex As New Regex("^" & pragma.Arguments(2) & "$", RegexOptions.IgnoreCase)
            Dim nameRegex As New Regex("^" & pragma.Arguments(3) & "$", RegexOptions.IgnoreCase)
            Dim addOperator As String = ""
            ' A leading operator changes an existing value, e.g. "+120" adds 120 and "*2" doubles
            ' it. "=" or no operator replaces the value, and "\" divides exactly like "/".
            If "+-*/\=".Contains(propValue.Substring(0, 1)) Then
                addOperator = propValue.Substring(0, 1)
                propValue = propValue.Substring(1)
            End If

            For Each comp2 As VBComponent In AllComponents
                If comp2.TypeName Is Nothing Then Continue For
                ' discard if there's a no match in name or type
                If Not typeRegex.IsMatch(comp2.TypeName) Then Continue For
                If Not nameRegex.IsMatch(comp2.NameAndIndex) Then Continue For

                ' add property
                Dim oldPropValue As Object = Nothing
                If Not comp2.Properties.TryGetValue(propName, oldPropValue) Then
                    ' A missing property is added as the raw string. Any operator has already been
                    ' stripped, so "+120" adds the value 120.
                    comp2.Properties.Add(propName, propValue)
                Else
                    If IsAnyOf(addOperator, "", "=") Then
                        Try
                            ' set property directly
                            comp2.SetProperty(propName, Convert.ChangeType(propValue, comp2.GetPropertyType(propName)))
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            ' execute the arithmetical operator
                            Dim oldPropValueDbl As Double = CType(comp2.GetPropertyValue(Of Double)(propName, 0.0), Double)
                            If addOperator = "+" Then
                                oldPropValueDbl += CDbl(propValue)
                            ElseIf addOperator = "-" Then
                                oldPropValueDbl -= CDbl(propValue)
                            ElseIf addOperator = "*" Then
                                oldPropValueDbl *= CDbl(propValue)
                            ElseIf addOperator = "/" OrElse addOperator = "\" Then
                                oldPropValueDbl /= CDbl(propValue)
                            End If
                            comp2.SetProperty(propName, Convert.ChangeType(oldPropValueDbl, comp2.GetPropertyType(propName)))
                        Catch ex As Exception
                        End Try

                    End If
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' VB.NET counterpart of GenerateWinFormCodeCS. Unlike the C# path it emits no event hookup
    ''' lines.
    ''' </summary>
    Private Sub GenerateWinFormCode(ByVal code As StringBuilder)
        If TranslateHelpers.UseCSharp Then
            GenerateWinFormCodeCS(code)
            Exit Sub
        End If

        ' some definitions that are generated by the VS.NET designer
        code.Insert(0, FormatCode("<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class §0" & EOL _
                                  & VBT & "Inherits §1" & EOL & EOL, Symbol.NetNameWithClassSuffix(Nothing), Component.NetType.FullName))
        ' "-1" is how VB6 stores True. Such user controls get ParentControlDesigner, so child
        ' controls can be dropped on them in the designer.
        If ProjectItem.Kind = ProjectItemKind.UserControl AndAlso Component.GetPropertyValue(Of String)("ControlContainer", "") = "-1" Then
            ' It is inserted after the class header, so at position 0 it lands above the class
            ' line as its attribute.
            code.Insert(0, FormatCode("<System.ComponentModel.Designer(""System.Windows.Forms.Design.ParentControlDesigner, System.Design"", GetType(System.ComponentModel.Design.IDesigner))> _" & EOL))
        End If

        AppendCode(code, VBT & "'Required by the Windows Form Designer" & EOL _
                         & VBT & "Private components As System.ComponentModel.IContainer" & EOL)
        GenerateControlVariables(code, AllComponents)
        AppendCode(code, EOL & VBT & "'NOTE: The following procedure is required by the Windows Form Designer" & EOL)
        AppendCode(code, VBT & "'It can be modified using the Windows Form Designer." & EOL)
        AppendCode(code, VBT & "'Do not modify it using the code editor." & EOL)
        AppendCode(code, VBT & "<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()" & EOL)
        AppendCode(code, VBT & VBT & "Me.components = New System.ComponentModel.Container()" & EOL)

        ' if the form has a resx file associated with it
        ' then define a resources variable to access it
        If Resources.Count > 0 OrElse ProjectItem.ResourceFileName <> "" Then
            AppendCode(code, " " & VBT & VBT & "Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(§0))" & EOL, Symbol.NetName)
        End If

        ' insert serialized code for each component
        For Each comp As VBComponent In AllComponents
            Dim containerName As String = ""
            ' Same rule as the C# path: only types with an IContainer constructor receive
            ' "components".
            If comp.NetType IsNot Nothing AndAlso comp.NetType.GetConstructor(New Type() {GetType(IContainer)}) IsNot Nothing Then
                containerName = "components"
            End If
            AppendCode(code, VBT & VBT & "§0 = New §1(§2)" & EOL, comp.GetNetName, comp.NetTypeName, containerName)
        Next

        For Each dataEnvName As String In DataEnvironments
            AppendCode(code, VBT & VBT & "Me.§0 = New §0.§1" & EOL, dataEnvName, "DesignTimeInstance")
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresSuspendLayout Then
                AppendCode(code, VBT & VBT & "§0.SuspendLayout()" & EOL, comp.GetNetName)
            End If
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresBeginInit Then
                AppendCode(code, VBT & VBT & "CType(§0, System.ComponentModel.ISupportInitialize).BeginInit()" & EOL, comp.GetNetName)
            End If
        Next

        AppendCode(code, VBT & VBT & "Me.SuspendLayout()" & EOL)

        For Each comp As VBComponent In AllComponents
            GeneratePropertyInitialization(code, comp)
        Next

        ' generate properties for the form itself
        GeneratePropertyInitialization(code, Component)
        code.AppendLine()

        GenerateAddChildControls(code, Component)

        For Each comp As VBComponent In AllComponents
            ' call the EpilogueCode method for each 
            Dim suppClass As Type = Nothing
            If TranslateHelpers.VB6ControlSupportTypes.TryGetValue(comp.NetWrapperType, suppClass) Then
                Dim support As VB6ObjectSupportBase = CreateSupportObject(suppClass)
                Dim controlName As String = comp.GetNetName
                Try
                    ' generating of Epilogue code (if defined)
                    Dim sic As New ControlSupportInfo(comp, Component, controlName, FileBytes, Resources, Symbol.Pragmas, Nothing)
                    AppendCode(code, support.GenerateEpilogueCode(sic))
                Catch ex As Exception
                End Try
            End If
        Next

        ' the controls in the AlignXxxx are treated differently, they must always be the first child
        ' and the dock property must be applied last
        Dim alignNoneControl As String = Nothing
        Dim alignTopComps As New List(Of VBComponent)
        Dim alignBottomComps As New List(Of VBComponent)
        Dim alignOtherComps As New List(Of VBComponent)
        For Each comp As VBComponent In AllComponents
            Dim alignValue As String = comp.GetPropertyValue(Of String)("Align", "0")
            If comp.NetType Is GetType(VB6MainMenu) Then
                alignNoneControl = comp.NetName
            ElseIf comp.NetType Is GetType(VB6Toolbar) Then
                alignTopComps.Add(comp)
            ElseIf alignValue = "1" Then
                alignOtherComps.Add(comp)
            ElseIf alignValue = "2" Then
                alignBottomComps.Add(comp)
            End If
        Next

        ' sort components based on their TOP value, so they can be inserted in an order that
        ' is not dissimilar from the way they were displayed in the original VB6 form 
        ' (NOTE: the Z-order, infact, was not rigorously defined in VB6, as opposed to this code
        ' which ensures controls at upper positions are always found over the ones at lower positions)
        alignTopComps.Sort(AddressOf CompareControlsOnTopProperty)
        alignOtherComps.Sort(AddressOf CompareControlsOnTopProperty)
        alignBottomComps.Sort(AddressOf CompareControlsOnTopProperty)
        ' just for bottom comp, reverse the list because the property should be applied last
        alignBottomComps.Reverse()

        ' background controls are controls that were inserted at the first position
        ' in the VB6 form or user control, but not in the VB.NET one, because there
        ' could be non-control components mixed in, unlike the VB6 case
        For Each comp As VBComponent In ProjectItem.BackgroundComponents
            If Not comp.IsControl Then Continue For
            Dim ctrlName As String = comp.Symbol.NetName
            ' if the control is contained in a control array then use the control array name 
            If comp.CompanionComponent IsNot Nothing Then
                ctrlName = comp.CompanionComponent.Name
            End If
            AppendCode(code, VBT & VBT & "Me.Controls.SetChildIndex(Me.§0, 0)" & EOL, ctrlName)
        Next

        If alignNoneControl IsNot Nothing Then
            AppendCode(code, VBT & VBT & "Me.Controls.SetChildIndex(Me.§0, 0)" & EOL, alignNoneControl)
        End If
        For Each comp As VBComponent In alignTopComps
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            ' Toolbars again get two calls, one for the field §0 and one for §0_Control.
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(Me.§0, 0)" & EOL _
            & VBT & VBT & "§1.Controls.SetChildIndex(Me.§0_Control, 0)" & EOL, comp.NetName, comp.Container.GetNetName())
        Next
        For Each comp As VBComponent In alignOtherComps
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(Me.§0, 0)" & EOL, comp.NetName, comp.Container.GetNetName())
        Next
        For Each comp As VBComponent In alignBottomComps
            If ProjectItem.BackgroundComponents.Contains(comp) Then Continue For
            If ProjectItem.ForemostComponents.Contains(comp) Then Continue For
            AppendCode(code, VBT & VBT & "§1.Controls.SetChildIndex(Me.§0, 0)" & EOL, comp.NetName, comp.Container.GetNetName())
        Next

        ' foremost components are controls that have been overridden because there are components
        ' that have been mixed in with them
        For Each comp As VBComponent In ProjectItem.ForemostComponents
            If Not comp.IsControl Then Continue For
            Dim ctrlName As String = comp.Symbol.NetName
            ' if the control is contained in a control array then use the control array name 
            If comp.CompanionComponent IsNot Nothing Then
                ctrlName = comp.CompanionComponent.Name
            End If
            AppendCode(code, VBT & VBT & "Me.Controls.SetChildIndex(Me.§0, 0)" & EOL, ctrlName)
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresBeginInit Then
                AppendCode(code, VBT & VBT & "CType(§0, System.ComponentModel.ISupportInitialize).EndInit()" & EOL, comp.GetNetName)
            End If
        Next

        For Each comp As VBComponent In AllComponents
            If comp.RequiresSuspendLayout Then
                AppendCode(code, VBT & VBT & "§0.ResumeLayout(False)" & EOL, comp.GetNetName)
            End If
        Next

        AppendCode(code, VBT & VBT & "Me.ResumeLayout(False)" & EOL & _
                         VBT & VBT & "Me.PerformLayout()" & EOL & _
                         VBT & "End Sub" & EOL & EOL)
        AppendCode(code, "#End Region" & EOL & EOL)
        ' append the END CLASS block
        AppendCode(code, EOL & "End Class" & EOL)

    End Sub

    ''' <summary>
    ''' VB declarations add WithEvents for components that expose events and Shadows when the base
    ''' type has an accessible member with the same name, e.g. "Public WithEvents Command1 As
    ''' System.Windows.Forms.Button".
    ''' </summary>
    Private Sub GenerateControlVariables(ByVal code As StringBuilder, ByVal compList As IEnumerable(Of VBComponent))
        If TranslateHelpers.UseCSharp Then
            GenerateControlVariablesCS(code, compList)
            Exit Sub
        End If

        Dim scope As String = IIF(ProjectItem.IsForm, "Public ", "Private ")
        For Each comp As VBComponent In compList
            Dim [withEvents] As String = IIF(comp.ExposesEvents, "WithEvents ", "")
            Dim [shadows] As String = IIF(CheckRequiresShadows(comp.NetName), "Shadows ", "")
            AppendCode(code, VBT & "§0§1§2§3 As §4" & EOL, scope, [shadows], [withEvents], comp.NetName, comp.NetTypeName)
        Next
    End Sub

    ''' <summary>
    ''' The type needs a public parameterless constructor and must derive from VB6ObjectSupportBase,
    ''' or the cast fails.
    ''' </summary>
    Private Function CreateSupportObject(ByVal ty As Type) As VB6ObjectSupportBase
        Return CType(Activator.CreateInstance(ty), VB6ObjectSupportBase)
    End Function

    ''' <summary>
    ''' translatedProps is always reset to a new dictionary, even when no attribute exists, so
    ''' callers can read it without a null check.
    ''' </summary>
    Private Function GetIgnoreMembersRegex(ByVal comp As VBComponent,
                                           Optional ByRef translatedProps As StringDictionary(Of String) = Nothing) As Regex
        Dim attr As VB6ObjectAttribute = ParseHelpers.GetVB6ObjectAttribute(comp.NetType, comp.NetWrapperType)
        translatedProps = New StringDictionary(Of String)
        If attr Is Nothing Then Return Nothing

        Dim sIgnore As String = attr.IgnoreMembers
        Dim sTranslate As String = attr.TranslateProperties

        ' in case of an UserControl defined in the same project, also check the pragmas
        If ExternalObjectsHelpers.DefaultUserControlType.IsAssignableFrom(comp.NetType) AndAlso comp.Symbol.EvalTypeSymbol(ProjectItem) IsNot Nothing Then
            Dim sIgnorePragma As String = comp.Symbol.TypeSymbol.GetTextPragma("ignoremembers")
            If sIgnorePragma.Length > 0 Then
                sIgnore = sIgnorePragma & If(sIgnore.Length > 0, "|", "") & sIgnore
            End If

            Dim sTranslatePragma As String = comp.Symbol.TypeSymbol.GetTextPragma("translateproperties")
            If sTranslatePragma.Length > 0 Then
                sTranslate = sTranslatePragma & If(sTranslate.Length > 0, ",", "") & sTranslate
            End If
        End If

        ' collect the proper regexes
        Dim ignoreMembersRegex As Regex = Nothing
        If sIgnore.Length > 0 Then
            Try
                ' The list is wrapped as "^(...)$", so a pattern must match the whole property
                ' name. An invalid pattern is logged and nothing is ignored.
                ignoreMembersRegex = New Regex("^(" & sIgnore & ")$", RegexOptions.IgnoreCase)
            Catch ex As Exception
                Solution.LogWarning(ParserMessageCategory.VBMisc, "ERROR {0} while evaluating the regex: {1}", ex.Message, sIgnore)
            End Try
        End If

        ' initialize the dictionary of translated properties
        For Each si As String In sTranslate.Split(","c)
            Dim ss() As String = si.Split("="c)
            If ss.Length = 2 Then translatedProps.Add(ss(0), ss(1))
        Next

        Return ignoreMembersRegex

    End Function

    ''' <summary>
    ''' generates: Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular)
    ''' </summary>
    Private Sub GeneratePropertyInitialization(ByVal code As StringBuilder, ByVal comp As VBComponent)
        If TranslateHelpers.UseCSharp Then
            GeneratePropertyInitializationCS(code, comp)
            Exit Sub
        End If

        Dim controlName As String = comp.GetNetName

        ' insert intro code
        AppendCode(code, VBT & VBT & "'" & EOL & VBT & VBT & "' §0" & EOL & VBT & VBT & "'" & EOL, comp.NetName)

        If comp.NetType.GetProperty("Name") IsNot Nothing Then
            AppendCode(code, VBT & VBT & "§0.§1 = ""§2""" & EOL, controlName, "Name", comp.NetName)
        End If

        ' ignore properties that are not settable
        comp.ExcludedProperties.Add("Name")
        comp.ExcludedProperties.Add("Index")

        If GetType(IVB6HasParentForm).IsAssignableFrom(comp.NetWrapperType) Then
            AppendCode(code, VBT & VBT & "§0.ParentForm = Me" & EOL, controlName)
            AppendCode(code, VBT & VBT & "§0.Name6 = ""§1""" & EOL, controlName, comp.NetName)
        End If

        ' get the code to be appended if the control has custom serialization code
        Dim sizeChangedCode As String = GetCustomSerializedCode(comp)

        ' add size and location
        Dim sizeLoc As Rectangle = GetSizeAndLocation(comp)
        If sizeLoc.Width > Integer.MinValue Then
            AppendCode(code, VBT & VBT & "§0.Size = New System.Drawing.Size(§1, §2)" & EOL, controlName, sizeLoc.Width, sizeLoc.Height)
        End If
        If sizeLoc.X > Integer.MinValue Then
            AppendCode(code, VBT & VBT & "§0.Location = New System.Drawing.Point(§1, §2)" & EOL, controlName, sizeLoc.X, sizeLoc.Y)
        End If

        ' process font properties
        Dim typeSymb As VBSymbol = EnsureComponentTypeSymbol(comp)
        Dim fontProps As StringDictionary(Of Object) = GetFontProperties(comp, typeSymb)
        ' add these properties so they'll be set with the other ones
        comp.Properties.AddRange(fontProps)

        ' generate buttons that are mapped from others with a different control style
        If comp.IsPushButtonControl Then
            ' special case for buttons that behave as defaults
            If comp.GetPropertyValue(Of Boolean)("Default", False) Then
                AppendCode(code, VBT & VBT & "Me.AcceptButton = §0" & EOL, controlName)
            End If
            If comp.GetPropertyValue(Of Boolean)("Cancel", False) Then
                AppendCode(code, VBT & VBT & "Me.CancelButton = §0" & EOL, controlName)
            End If
            ' don't map this property
            comp.ExcludedProperties.Add("Default")
            comp.ExcludedProperties.Add("Cancel")
        End If

        ' handle pragmas that tells that a property for the form must be written
        Dim addedProperties As List(Of String) = AddPropertiesByPragmas(comp)

        ' if the original VB6 property has a non-design default value, then apply it
        AssignDefaultPropertyValues(comp)

        ' now processes all properties not yet processed
        Dim translatedPropsDic As StringDictionary(Of String) = Nothing
        For Each de As KeyValuePair(Of String, Object) In GetAssignableProperties(comp, addedProperties, translatedPropsDic)
            Dim propName As String = de.Key
            Dim propValue As Object = de.Value
            Dim propTranslatedName As String = translatedPropsDic.GetValue(propName, propName)

            Try
                GeneratePropertyAssignment(code, comp, propName, propValue, propTranslatedName)
            Catch ex As Exception
                Solution.LogException(ParserMessageCategory.VBMisc, "Unable to assign §0.§1 property   (value=§2)", comp.Name, propName, propValue)
            End Try
        Next

        If sizeChangedCode IsNot Nothing Then
            AppendCode(code, sizeChangedCode, controlName)
        End If

    End Sub

    ''' <summary>
    ''' Public properties marked Obsolete, directly or through inheritance, are kept out of the
    ''' emitted assignments.
    ''' </summary>
    Private Sub ExcludeObsoleteProperties(ByVal comp As VBComponent, ByVal type As Type)
        Dim pi As PropertyInfo
        For Each pi In type.GetProperties()
            If pi.IsDefined(GetType(System.ObsoleteAttribute), True) Then
                comp.ExcludedProperties.Add(pi.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up the support class by NetWrapperType. When there is no support class or it throws,
    ''' the result is "".
    ''' </summary>
    Private Function GetCustomSerializedCode(ByVal comp As VBComponent, Optional ByRef nestedXml As String = Nothing) As String
        Dim suppClass As Type = Nothing
        If TranslateHelpers.VB6ControlSupportTypes.TryGetValue(comp.NetWrapperType, suppClass) Then
            Dim support As VB6ObjectSupportBase = CreateSupportObject(suppClass)
            Dim controlName As String = comp.GetNetName
            Dim sCode As String
            Try
                ' generating of Prologue/Epilogue code (if defined)
                Dim sic As New ControlSupportInfo(comp, Component, controlName, FileBytes, Resources, Symbol.Pragmas, Nothing)
                sCode = support.GeneratePropertyCode(sic)
            Catch ex As Exception
                Return ""
            End Try
            Return sCode
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Get size and location of visual control and decorate them with pixel conversion if needed
    ''' </summary>
    Private Function GetSizeAndLocation(ByVal comp As VBComponent) As Rectangle
        Dim res As New Rectangle(Integer.MinValue, Integer.MinValue, Integer.MinValue, Integer.MinValue)
        Dim isPowerpack As Boolean = IsDefinedInCAPowerPack(comp.NetType.FullName)

        ' handle power pack shapes
        If comp.IsControl OrElse (isPowerpack AndAlso comp.TypeName = "VB.Shape") Then

            If comp.Properties.ContainsKey("Left") AndAlso Not comp.ExcludedProperties.Contains("Left") Then

                ' Twips are divided by twips per pixel, e.g. Width 1215 at 15 twips per pixel
                ' gives 81. The Double result is stored in an Integer with VB rounding: 1000 / 15
                ' ≈ 66.67 gives 67.
                Dim dxTwips As Double = GetTwipsPerPixelsX()
                Dim dyTwips As Double = GetTwipsPerPixelsY()

                Dim controlName As String = comp.GetNetName

                ' add code to determine the size
                If comp.Properties.ContainsKey("Width") AndAlso comp.Properties.ContainsKey("Height") Then
                    res.Width = comp.GetPropertyValue(Of Single)("Width", 0!) / dxTwips
                    res.Height = comp.GetPropertyValue(Of Single)("Height", 0!) / dyTwips
                End If

                ' add code to determine the location
                If comp.Properties.ContainsKey("Left") AndAlso comp.Properties.ContainsKey("Top") Then
                    res.X = comp.GetPropertyValue(Of Single)("Left", 0!) / dxTwips
                    res.Y = comp.GetPropertyValue(Of Single)("Top", 0!) / dyTwips
                    If comp.Container IsNot Nothing Then
                        ' The container offsets are added after conversion, so they are in pixels.
                        res.X += comp.Container.DeltaLeft
                        res.Y += comp.Container.DeltaTop
                    End If
                End If

                ' don't assign Location, Size, Height, Width and Left later
                comp.ExcludedProperties.AddRange({"Left", "Top", "Width", "Height"})
                Return res

            End If
        End If

        ' Lines from the power pack keep their endpoint properties, shifted by the container
        ' offset. Only the endpoints move.
        If isPowerpack AndAlso comp.TypeName = "VB.Line" AndAlso comp.Container IsNot Nothing Then
            comp.SetProperty("X1_", comp.GetPropertyValue(Of Integer)("X1_", 0) + comp.Container.DeltaLeft)
            comp.SetProperty("X2_", comp.GetPropertyValue(Of Integer)("X2_", 0) + comp.Container.DeltaLeft)
            comp.SetProperty("Y1_", comp.GetPropertyValue(Of Integer)("Y1_", 0) + comp.Container.DeltaTop)
            comp.SetProperty("Y2_", comp.GetPropertyValue(Of Integer)("Y2_", 0) + comp.Container.DeltaTop)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Return a symbol representing the component type, or info stored in a property
    ''' </summary>
    Private Function EnsureComponentTypeSymbol(ByVal comp As VBComponent) As VBSymbol
        Dim typeSymb As VBSymbol = Nothing
        If comp.Symbol IsNot Nothing Then
            ' forms, user controls and user documents have no type symbol of their own:
            ' in that case use the symbol of the project item
            typeSymb = comp.Symbol.EvalTypeSymbol(ProjectItem)
            If typeSymb Is Nothing AndAlso comp.Symbol Is ProjectItem.Symbol Then
                typeSymb = comp.Symbol
            End If
        End If
        Return typeSymb
    End Function

    Private Function AddPropertiesByPragmas(ByVal comp As VBComponent) As List(Of String)
        ' handle pragmas that tells that a property for the form must be written
        Dim addedProperties As New List(Of String)
        If comp.Symbol IsNot Nothing AndAlso comp.Symbol.PragmaCount > 0 Then
            ' look for pragmas that specify we need to write a property setting
            For Each pragma As VBPragma In comp.Symbol.Pragmas
                If EqualStrings(pragma.Name, "writeproperty") Then
                    Dim propName As String = pragma.Arguments(0)
                    Dim propValue As String = pragma.Arguments(1)
                    comp.SetProperty(propName, propValue)
                    addedProperties.Add(propName)
                End If
            Next
        End If
        Return addedProperties
    End Function

    ''' <summary>
    ''' Finds fonts by keys ending in ".Name", e.g. "Font.Name" gives the base "Font". All six
    ''' sibling keys must exist unless the type symbol says the property is a GDI font.
    ''' </summary>
    Private Function GetFontProperties(ByVal comp As VBComponent, ByVal typeSymb As VBSymbol,
                                       Optional ByVal setExcludedProperties As Boolean = True) As StringDictionary(Of Object)
        Dim fontProps As New StringDictionary(Of Object)
        For Each de As KeyValuePair(Of String, Object) In comp.Properties

            ' check for font properties
            Dim propName As String = de.Key
            If Not propName.EndsWith(".Name") Then Continue For
            If comp.ExcludedProperties.Contains(propName) Then Continue For

            propName = DeleteFromEnd(propName, ".Name".Length)

            ' font properties of .NET components (e.g. System.Drawing.Font) don't need all the sub-properties
            Dim propSymb As VBSymbol = Nothing
            If typeSymb IsNot Nothing Then
                propSymb = typeSymb.Symbols(propName)
            End If
            If propSymb IsNot Nothing AndAlso propSymb.EvalTypeSymbol(ProjectItem) IsNot Nothing AndAlso propSymb.IsGdiFont Then
            ElseIf Not comp.Properties.ContainsKey(propName & ".Size") _
            OrElse Not comp.Properties.ContainsKey(propName & ".Charset") _
            OrElse Not comp.Properties.ContainsKey(propName & ".Weight") _
            OrElse Not comp.Properties.ContainsKey(propName & ".Italic") _
            OrElse Not comp.Properties.ContainsKey(propName & ".Strikethrough") _
            OrElse Not comp.Properties.ContainsKey(propName & ".Underline") Then
                Continue For
            End If

            ' if we get to this line we are quite sure we are dealing with a font object
            Dim font As New FontInfo
            ' The defaults are used only when a sibling is absent, which can happen only on the
            ' GDI-font path.
            font.Name = comp.GetPropertyValue(Of String)(propName & ".Name", "Arial")
            font.Size = comp.GetPropertyValue(Of Single)(propName & ".Size", 8!)
            font.CharSet = comp.GetPropertyValue(Of Integer)(propName & ".Charset", 0)
            ' Weight above 400 counts as bold, e.g. 700 is bold and 400 is not.
            font.Bold = comp.GetPropertyValue(Of Integer)(propName & ".Weight", 400) > 400
            font.Italic = comp.GetPropertyValue(Of Boolean)(propName & ".Italic", False)
            font.Strikethrough = comp.GetPropertyValue(Of Boolean)(propName & ".Strikethrough", False)
            font.Underline = comp.GetPropertyValue(Of Boolean)(propName & ".Underline", False)

            ' look for a replacefont pragma
            Dim pragma As VBPragma = Symbol.Pragmas.Search("replacefontsize", font.Name, font.Size)
            If pragma IsNot Nothing Then
                font.Name = pragma.Arguments(2)
                font.Size = CSng(pragma.Arguments(3))
            Else
                pragma = Symbol.Pragmas.Search("replacefont", font.Name)
                If pragma IsNot Nothing Then
                    font.Name = pragma.Arguments(1)
                End If
            End If

            ' transform some font names to more common ones
            If IsAnyOf(font.Name, "Courier", "Fixedsys") Then
                font.Name = "Courier New"
            ElseIf IsAnyOf(font.Name, "Modern", "MS Sans Serif", "MS Serif", "Roman", "Script", _
                             "Small Fonts", "System", "Terminal") _
            OrElse font.Name.StartsWith("WST_") Then
                ' these are conventional names in VB6 form designers for Windows standard fonts
                font.Name = "Microsoft Sans Serif"
            End If

            ' save this info
            fontProps.Add(propName, font)

            ' remember that we must not deal later with this property anymore
            If setExcludedProperties Then
                comp.ExcludedProperties.AddRange(New String() {propName & ".Name", propName & ".Size", _
                                                               propName & ".Charset", propName & ".Weight", _
                                                               propName & ".Italic", propName & ".Strikethrough", _
                                                               propName & ".Underline"})
            End If
        Next

        ' add font property if the object is contained in another that has an inherited font
        If comp.Container IsNot Nothing AndAlso Not fontProps.ContainsKey("Font") AndAlso comp.NetType IsNot Nothing _
            AndAlso Not comp.NetType.IsSubclassOf(GetType(AxHost)) AndAlso comp.NetType.GetProperty("Font") IsNot Nothing Then

            ' check if the container has a font that is not the default
            ' as a design default value may be unknown, let's check 
            ' if at least one font property is known for the container object
            Dim contComp As VBComponent = comp.Parent
            If contComp IsNot Nothing AndAlso contComp IsNot comp Then
                Dim dic As StringDictionary(Of Object) = GetFontProperties(contComp, contComp.Symbol, False)
                If dic.Count > 0 Then
                    ' The container's font entries are returned, so the caller adds them to this
                    ' component's properties.
                    Return dic
                End If
            End If

            ' assign default font 
            Dim font As New FontInfo
            font.Name = "Microsoft Sans Serif"
            font.Size = 8!
            Dim pragma As VBPragma = Symbol.Pragmas.Search("formfont")
            If pragma IsNot Nothing Then
                font.Name = pragma.Arguments(0)
                ' The size argument goes through CSng, so "9.75" is kept as is.
                If pragma.Arguments.Length >= 2 Then font.Size = CSng(pragma.Arguments(1))
            End If
            ' add property
            comp.Properties.Add("Font", font)
        End If

        Return fontProps

    End Function

    Private Sub AssignDefaultPropertyValues(ByVal comp As VBComponent)
        Dim attr As VB6ObjectAttribute = ParseHelpers.GetVB6ObjectAttribute(comp.NetType, comp.NetWrapperType)
        If attr Is Nothing OrElse attr.DefaultPropertyValues = "" Then Return

        ' The attribute lists "Name=Value" pairs separated by commas, e.g. "A=1,B=0".
        For Each s As String In Split(attr.DefaultPropertyValues, ",")
            Dim defPropParts() As String = Split(s, "=")
            Dim name As String = defPropParts(0)
            Dim value As String = defPropParts(1)
            If Not comp.Properties.ContainsKey(name) AndAlso Not comp.ExcludedProperties.Contains(name) Then
                comp.Properties.Add(name, value)
            End If
        Next
    End Sub

    Private Function GetAssignableProperties(ByVal comp As VBComponent, ByVal addedProperties As List(Of String),
                                             ByRef translatedProps As StringDictionary(Of String)) As StringDictionary(Of Object)

        Dim newProps As New StringDictionary(Of Object)
        Dim ignoreMembersRegex As Regex = GetIgnoreMembersRegex(comp, translatedProps)

        For Each de As KeyValuePair(Of String, Object) In comp.Properties

            Dim propName As String = de.Key
            If Not addedProperties.Contains(propName) Then
                If comp.ExcludedProperties.Contains(propName) Then Continue For
                If propName.StartsWith("_") Then Continue For

                If ignoreMembersRegex IsNot Nothing AndAlso ignoreMembersRegex.IsMatch(propName) Then Continue For
            End If

            ' For a duplicate key only the first value is kept, and the repeat is traced.
            If Not newProps.ContainsKey(de.Key) Then
                newProps.Add(de.Key, de.Value)
            Else
                DebugHelpers.Trace(1, "FormGenerator.GetAssignableProperties: key already exists for {0}.{1}", comp.Name, de.Key)
            End If
        Next

        Return newProps

    End Function

    ''' <summary>
    ''' VB.NET counterpart of GeneratePropertyAssignmentCS. It writes True/False, CType casts,
    ''' "Nothing", and colors through FromOleColor6 with VB hex kept.
    ''' </summary>
    Private Sub GeneratePropertyAssignment(ByVal code As StringBuilder, ByVal comp As VBComponent,
                                           ByVal propName As String, ByVal propValue As Object, ByVal propTranslatedName As String)
        If TranslateHelpers.UseCSharp Then
            GeneratePropertyAssignmentCS(code, comp, propName, propValue, propTranslatedName)
            Exit Sub
        End If

        ' assign the property value, properly formatted
        Dim controlName As String = comp.GetNetName
        Dim propType As Type = comp.GetPropertyType(propName)
        If propType Is Nothing Then
            propType = comp.GetPropertyType(propTranslatedName)
        End If

        Dim propValueStr As String = "Nothing"
        If propValue IsNot Nothing Then propValueStr = propValue.ToString

        ' special properties first
        If propName = "ToolTipText" Then
            If propValueStr = "" Then
                Exit Sub
            End If
            AppendCode(code, VBT & VBT & "Me.ToolTip1.SetToolTip(§0, §1)" & EOL, controlName, EmbedInQuotes(propValueStr))
            ' there are cases (e.g. VB.Line Visible) where setting the tooltiptext doesn't imply we don't
            ' need to assign the native property
            If Not comp.MustSerializeProperty(propName) Then
                Exit Sub
            End If
        ElseIf propName = "IMEMode" AndAlso comp.NetType IsNot Nothing AndAlso comp.NetType.IsSubclassOf(GetType(Control)) Then
            Dim value As Integer = 0
            If Integer.TryParse(propValue, value) Then propValueStr = "Windows.Forms.ImeMode." & System.Enum.GetName(GetType(ImeMode), value)

            'Check cases that are enums of a user control defined in the project
        ElseIf propType Is Nothing AndAlso comp.NetType Is GetType(VB6UserControl) AndAlso comp.Symbol.TypeSymbol IsNot Nothing _
               AndAlso comp.Symbol.TypeSymbol.IsInProject(Me.Project) _
               AndAlso System.Text.RegularExpressions.Regex.IsMatch(propValueStr, "^\d+$") Then
            Dim propProjectItem As VBProjectItem = comp.Symbol.TypeSymbol.GetProjectItem(False)
            If propProjectItem IsNot Nothing AndAlso propProjectItem.Symbol.Symbols(propName) IsNot Nothing AndAlso propProjectItem.Symbol.Symbols(propName).IsEnumValue Then
                Dim enumTypeSym As VBSymbol = propProjectItem.Symbol.Symbols(propName).TypeSymbol
                If enumTypeSym IsNot Nothing Then
                    Dim enumValueName As String = enumTypeSym.GetEnumItemName(CInt(propValueStr), False)
                    If enumValueName IsNot Nothing Then propValueStr = FormatCode("§0.§1", enumTypeSym.Name, enumValueName)
                End If
            End If
        End If

        If propType Is Nothing Then
            ' unknown property type: keep the value as is
        ElseIf propType Is GetType(String) Then
            propValueStr = EmbedInQuotes(propValueStr)
        ElseIf propType Is GetType(Char) Then
            If String.IsNullOrEmpty(propValueStr) Then
                propValueStr = "ChrW(0)"
            Else
                propValueStr = FormatString("""§0""c", propValueStr(0))
            End If
        ElseIf propType Is GetType(Boolean) Then
            propValueStr = CBool(propValue).ToString()
        ElseIf propType Is GetType(Keys) Then
            propValueStr = VB6ShortcutToNetKeys(propValueStr)

        ElseIf IsColorType(propType) Then
            If EndsWithAnyOf(propValueStr, "%", "&") Then
                propValueStr = DeleteFromEnd(propValueStr, 1)
            End If
            propValueStr = FormatString("FromOleColor6(CInt(§0))", propValueStr)
        ElseIf propType.IsEnum Then
            ' special format for enum values
            Dim enumFullName As String = propType.FullName.Replace("+", ".")
            Dim enumName As String = System.Enum.GetName(propType, CInt(propValue))
            If Not String.IsNullOrEmpty(enumName) Then
                propValueStr = FormatCode("§0.§1", enumFullName, enumName)
            Else
                propValueStr = FormatCode("CType(§0, §1)", propValue, enumFullName)
            End If

        ElseIf propType Is GetType(Short) OrElse propType Is GetType(Integer) Then
            ' remove suffixes
            If EndsWithAnyOf(propValueStr, "%", "&") Then
                propValueStr = DeleteFromEnd(propValueStr, 1)
            End If

        ElseIf propType Is GetType(Single) OrElse propType Is GetType(Double) Then
            ' remove the digit group separator and set dot as decimal separator
            propValueStr = propValueStr.Replace(",", ".")

        ElseIf propType Is GetType(DateTime) Then
            ' special case for dates
            Dim propDate As DateTime
            If IsDelimitedString(propValueStr, "#") Then
                If Not DateTime.TryParse(propValueStr.Substring(1, propValueStr.Length - 2), propDate) Then
                    ' format is not correct:  skip
                    Exit Sub
                End If
            ElseIf Regex.IsMatch(propValueStr, "^\d+$") Then
                ' note that this doesn't include negative numbers
                propDate = New DateTime(599264352000000000L).AddDays(CInt(propValueStr))
            End If

            propValueStr = FormatCode("New Date(§0, §1, §2, §3, §4, §5, §6)",
                                      propDate.Year, propDate.Month, propDate.Day, propDate.Hour, propDate.Minute, _
                                      propDate.Second, propDate.Millisecond)

        ElseIf TypeOf propValue Is FontInfo Then
            ' special case for font
            Dim font As FontInfo = CType(propValue, FontInfo)
            Dim styles As String = ""
            If font.Bold Then styles &= " Or System.Drawing.FontStyle.Bold"
            If font.Italic Then styles &= " Or System.Drawing.FontStyle.Italic"
            If font.Strikethrough Then styles &= " Or System.Drawing.FontStyle.Strikeout"
            If font.Underline Then styles &= " Or System.Drawing.FontStyle.Underline"
            If styles.Length > 0 Then
                styles = styles.Substring(4)
            Else
                styles = "System.Drawing.FontStyle.Regular"
            End If
            propValueStr = FormatCode("New System.Drawing.Font(""§0"", §1!, §2, System.Drawing.GraphicsUnit.Point, CType(§3, Byte))",
                             font.Name, font.Size, styles, font.CharSet)

        ElseIf GetType(System.ComponentModel.Component).IsAssignableFrom(propType) AndAlso TypeOf propValue Is VBComponent Then
            Dim compRef As VBComponent = CType(propValue, VBComponent)
            propValueStr = compRef.GetNetName

        ElseIf GetType(System.ComponentModel.Component).IsAssignableFrom(propType) AndAlso TypeOf propValue Is String Then
            propValueStr = VBComponent.GetNetControlName(propValueStr)

        ElseIf GetType(Image).IsAssignableFrom(propType) OrElse propType Is GetType(Icon) Then
            ' assign picture and icon properties -- in .NET, setting the Image or Icon properties in the designer code
            ' has no effect: they are overridden by the PropertyInfo code generated ad assembly level
            ' by the Managed Resource Generator

            Dim data As Byte() = propValue
            Dim propFullName As String = IIF(comp Is ProjectItem.Component, "$this", comp.NetName) & "." & propName
            data = ConvertImageBytes(data, propType)
            Dim res As New VBResource(propFullName, data, propType, Nothing, Nothing)

            If res.Value IsNot Nothing AndAlso res.Value.Length > 0 Then
                Resources.Add(propFullName, res)
                ' generate resource name with indexer, to assign the value immediately AFTER the control was added to the control array
                propValueStr = FormatString("CType(resources.GetObject(""§0""), §1)", propFullName, propType.FullName)
            Else
                propValueStr = "Nothing"
            End If

        ElseIf propType Is GetType(Dictionary(Of String, Object)) OrElse propType Is GetType(VB6PropertyBag) Then
            ' same can be said with Dictionary(Of String,object) or VB6PropertyBag
            Dim propFullName As String = IIF(comp Is ProjectItem.Component, "$this", comp.NetName) & "." & propName
            If Resources.ContainsKey(propFullName) Then
                propValueStr = FormatString("CType(resources.GetObject(""§0""), §1)", propFullName, "System.Collections.Generic.Dictionary(Of String,Object)")
            Else
                propValueStr = "Nothing"
            End If

            ' handling of control reference type (they are controls, but are defined as Object)
        ElseIf propType Is GetType(Object) AndAlso Project.DataEnvironmentInstances.ContainsKey(propValueStr) Then
            ' do nothing, code is already set -- this is a reference to a data environment object

        ElseIf PropertyIsControlReference(comp, propName, propType) Then
            ' the control name is expected to be a control BY DEFINITION
            Dim refComp As VBComponent = Component.GetChildComponent(propValueStr, True)
            If refComp Is Nothing Then
                propValueStr = ""
            Else
                propValueStr = refComp.GetNetName
            End If

        ElseIf propType Is GetType(Object) AndAlso IsAnyOf(propName, "Tag") Then
            propValueStr = RenderConstantValue(propValue)

            ' catch all (quoted) strings with spaces and date literals
        ElseIf Not IsDelimitedString(propValueStr, """", "#") AndAlso propValueStr.IndexOfAny({" "c, "\"c}) >= 0 Then
            propValueStr = EmbedInQuotes(propValueStr)

        ElseIf propType Is GetType(Object) AndAlso Not Regex.IsMatch(propValueStr, "^\p{L}[\p{L}\d_]*$", RegexOptions.IgnoreCase) Then
            ' when a constant VB6 value (e.g. False) is saved to an object, 
            ' a number must replace it to avoid type ambiguities
            propValueStr = RenderConstantValue(propValue)

        End If

        ' check that the value is valid
        If propValueStr.EndsWith("[]") Then
            ' empty array -- this is just a warning because VB6 may serialize a variant array in the form data
            If VB6SpecialMethods.ConditionalBreak(1) Then
                Stop
                Exit Sub
            End If

        ElseIf propValueStr.Length > 0 Then
            AppendCode(code, VBT & VBT & "§0.§1 = §2" & EOL, controlName, propTranslatedName, propValueStr)
        End If

    End Sub

    ''' <summary>
    ''' Decides whether a value names another control and should be resolved to that control's .NET
    ''' name.
    ''' </summary>
    Private Function PropertyIsControlReference(ByVal comp As VBComponent,
                                                ByVal propName As String, ByVal ty As Type) As Boolean
        ' test whether it should be considered a control reference
        If ty Is GetType(Object) Then
            ' actually also test whether it is marked with annotation ControlRef
            Dim pi As PropertyInfo = comp.GetPropertyInfo(propName)
            If pi Is Nothing Then Exit Function

            Dim tca As TypeConverterAttribute = GetCustomAttribute(Of TypeConverterAttribute)(pi)
            Dim vb6Attr As VB6AnnotationAttribute = GetCustomAttribute(Of VB6AnnotationAttribute)(pi)
            ' ConverterTypeName is assembly-qualified, so it is matched on the full type name
            ' followed by ",".
            If tca IsNot Nothing AndAlso tca.ConverterTypeName.StartsWith(GetType(DataSourceConverter).FullName & ",") Then
                Return True
            ElseIf vb6Attr IsNot Nothing AndAlso vb6Attr.ControlRef Then
                Return True
            End If

        ElseIf ty Is GetType(IVB6DataSource) OrElse GetType(System.ComponentModel.Component).IsAssignableFrom(ty) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Output control creation code for non-control and control arrays
    ''' </summary>
    Private Sub GenerateAddChildControls(ByVal code As StringBuilder, ByVal comp As VBComponent)

        If TranslateHelpers.UseCSharp Then
            GenerateAddChildControlsCS(code, comp)
            Exit Sub
        End If

        ' list of child controls that are aligned to now sides -- these must be added in the proper sequence
        ' to preserve the Z-order
        Dim toppedComps As New List(Of VBComponent)
        For Each childComp As VBComponent In comp.Components
            If childComp.IsControl AndAlso childComp.GetPropertyValue(Of Integer)("Align", 0) <> 0 Then
                toppedComps.Add(childComp)
            ElseIf childComp.IsControl Then
                AppendCode(code, VBT & VBT & "§0.Controls.Add(§1)" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            ElseIf comp.NetType Is GetType(VB6MainMenu) Then
                AppendCode(code, VBT & VBT & "§0.Items.Add(§1)" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            ElseIf comp.NetType Is GetType(VB6Menu) Then
                AppendCode(code, VBT & VBT & "§0.DropDownItems.Add(§1)" & EOL, comp.GetNetName, childComp.NetName)
                GenerateAddChildControls(code, childComp)
            End If
        Next

        ' sort docked controls by their Top property, and insert the controls in this order
        ' to preserve the Z-order
        toppedComps.Sort(AddressOf CompareControlsOnTopProperty)

        For Each childComp As VBComponent In toppedComps
            AppendCode(code, VBT & VBT & "§0.Controls.Add(§1)" & EOL, comp.GetNetName, childComp.NetName)
            GenerateAddChildControls(code, childComp)
        Next

    End Sub

    ''' <summary>
    ''' A missing Top compares as Single.MinValue and sorts first. List.Sort is not stable, so
    ''' controls with equal Top can end up in any order.
    ''' </summary>
    Private Function CompareControlsOnTopProperty(ByVal x As VBComponent, ByVal y As VBComponent) As Integer
        Dim xval As Single = x.GetPropertyValue(Of Single)("Top", Single.MinValue)
        Dim yval As Single = y.GetPropertyValue(Of Single)("Top", Single.MinValue)
        Return xval.CompareTo(yval)
    End Function

    ''' <summary>
    ''' Placeholder arrays get a "_Placeholders" suffix so they do not collide with a regular array
    ''' of the same name.
    ''' </summary>
    Private Function GetControlArrayName(ByVal name As String, ByVal comp As VBComponent) As String
        ' get the name of the control array class containing this component
        Dim symb As VBSymbol = ProjectItem.FindSymbol(name, Nothing, False, Nothing, "")
        Dim res As String = symb.NetName

        ' placeholder control arrays must be treated differently
        If comp.NetType Is GetType(VB6Placeholder) Then res &= "_Placeholders"

        Return res
    End Function

    ''' <summary>
    ''' Checks the form's base .NET type, not the component's type, ignoring case as VB names do.
    ''' Only the first match is tested, and it counts only if it is public or protected.
    ''' </summary>
    Private Function CheckRequiresShadows(ByVal memberName As String) As Boolean
        ' check if the member was shadowed in a base class
        Dim mis As MemberInfo() = Me.Component.NetType.GetMember(memberName, BindingFlags.IgnoreCase Or BindingFlags.Public _
                                                                 Or BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim mi As MemberInfo

        ' test only the member found in the first matching base class
        If mis.Length = 0 Then Return False
        mi = mis(0)

        ' test access modifiers
        Try
            If TypeOf mi Is PropertyInfo Then
                ' A property with no accessors makes the index throw. The exception is caught and
                ' the result is False.
                Dim m As MethodInfo = CType(mi, PropertyInfo).GetAccessors(True)(0)
                Return m.IsPublic OrElse m.IsFamily

            ElseIf TypeOf mi Is MethodInfo Then
                Dim m As MethodInfo = CType(mi, MethodInfo)
                Return m.IsPublic OrElse m.IsFamily

            ElseIf TypeOf mi Is EventInfo Then
                Dim m As MethodInfo = CType(mi, EventInfo).GetAddMethod(True)
                Return m.IsPublic OrElse m.IsFamily

            End If
        Catch ex As Exception
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns "" when there are no resources. Otherwise it fills the embedded template with one
    ''' data element per resource.
    ''' </summary>
    Public Function GenerateResourceCode() As String
        If Resources.Count = 0 Then
            Return ""
        End If

        Dim sbResxCode As New StringBuilder

        For Each res As VBResource In Resources.Values

            Dim name As String = res.Name
            ' Property bags are written without a type attribute.
            If res.ResXType IsNot Nothing AndAlso IsAnyOf(res.ResXType, "VB6PropertyBag") Then
                AppendCode(sbResxCode, VBT & "<data name=""§0"" mimetype=""§1"">" & EOL _
                                                    & VBT & VBT & "<value>" & EOL, name, res.MimeType)
            Else
                AppendCode(sbResxCode, VBT & "<data name=""§0"" type=""§1"" mimetype=""§2"">" & EOL _
                                                    & VBT & VBT & "<value>" & EOL, name, res.ResXType & "", res.MimeType)
            End If
            Dim s As String = Convert.ToBase64String(res.Value)

            ' Base64 text is split into lines of 80 characters, e.g. 200 characters give lines of
            ' 80, 80 and 40.
            For index As Integer = 0 To s.Length - 1 Step 80
                Dim count As Integer = Math.Min(80, s.Length - index)
                AppendCode(sbResxCode, VBT & VBT & VBT & "§0" & EOL, s.Substring(index, count))
            Next
            AppendCode(sbResxCode, VBT & VBT & "</value>" & EOL _
                & VBT & "</data>" & EOL)

        Next

        ' read the form-specific resource file
        Dim resxFileName As String = Me.GetType().Namespace & ".Form.resx.xml"
        ' The template is the embedded resource named after this class's namespace plus
        ' ".Form.resx.xml".
        Dim resxCode As String
        Using sr As New System.IO.StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(resxFileName))

            ' replace
            resxCode = sr.ReadToEnd
        End Using
        ' The "<data name="*"/>" marker in the template is replaced by all generated data
        ' elements.
        resxCode = resxCode.Replace("<data name=""*""/>", GetSBString(sbResxCode))

        Return resxCode
    End Function

End Class
