Option Strict On
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' A component with its own components container, which is disposed along with it.
''' </summary>
Friend Class VB6ControlArray
   Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

   <DebuggerNonUserCode()>
   Public Sub New(ByVal Container As System.ComponentModel.IContainer)
      ' The parameterless constructor runs first, so InitializeComponent has completed before this
      ' component is added to Container.
      MyClass.New()

      'Erforderlich für die Unterstützung des Windows.Forms-Klassenkompositions-Designers
      Container.Add(Me)
   End Sub

   <DebuggerNonUserCode()>
   Public Sub New()
      MyBase.New()

      'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
      InitializeComponent()

   End Sub

   'Die Komponente überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
   <DebuggerNonUserCode()>
   Protected Overrides Sub Dispose(disposing As Boolean)
      ' The components container is disposed only on an explicit Dispose, not from finalization.
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   'Wird vom Komponenten-Designer benötigt.
   Private components As System.ComponentModel.IContainer

   'Hinweis: Die folgende Prozedur ist für den Komponenten-Designer erforderlich.
   'Das Bearbeiten ist mit dem Komponenten-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
   <DebuggerStepThrough()>
   Private Sub InitializeComponent()
      components = New System.ComponentModel.Container
   End Sub

#End Region
End Class
