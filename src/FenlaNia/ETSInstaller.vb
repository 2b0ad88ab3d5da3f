Imports System.Runtime.InteropServices

Namespace FenlaNia
<System.ComponentModel.RunInstaller(True)> Public Class ETSInstaller
   Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

   Public Sub New()
      MyBase.New()

      'This call is required by the Component Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub

   'Installer overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing Then
            If Not (components Is Nothing) Then
               components.Dispose()
            End If
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Required by the Component Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Component Designer
   'It can be modified using the Component Designer.  Do not modify it
   'using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      components = New System.ComponentModel.Container
   End Sub

#End Region

   ' Installer class overrides.
   Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
      MyBase.Install(stateSaver) ' This must be called at the beginning.
      Dim regAsm As RegistrationServices = New RegistrationServices
      ' SetCodeBase records the assembly's file path for COM. Registering also runs each class's
      ' ComRegisterFunction, which adds the ArcMap category entries.
      Dim result As Boolean
      Try
         result = regAsm.RegisterAssembly(Me.GetType.Assembly, AssemblyRegistrationFlags.SetCodeBase)
      Catch ex As NotImplementedException
         ' Mono registers nothing for COM and calls no ComRegisterFunction, so the classes' register
         ' functions are called as registration calls them.
         result = ESRI.ArcGIS.ADF.CATIDs.ComponentCategory.RegisterClasses(Me.GetType.Assembly)
      End Try
   End Sub

   Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
      MyBase.Uninstall(savedState) ' This must be called at the beginning.
      Dim regAsm As RegistrationServices = New RegistrationServices
      ' Unregistering runs each ComUnregisterFunction, which removes the category entries before
      ' the COM entries go.
      Try
         regAsm.UnregisterAssembly(Me.GetType.Assembly)
      Catch ex As NotImplementedException
         ' As in Install: under Mono the classes' unregister functions are called directly.
         ESRI.ArcGIS.ADF.CATIDs.ComponentCategory.UnregisterClasses(Me.GetType.Assembly)
      End Try
   End Sub
End Class
End Namespace
