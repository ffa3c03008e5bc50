' Hooks assembly COM registration into setup: an installer tool runs Install or Uninstall, and
' each calls RegistrationServices, which in turn runs every ComRegisterFunction or
' ComUnregisterFunction method in the assembly.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Configuration.Install

<System.ComponentModel.RunInstaller(True)> Public Class AnalystInstaller
    Inherits Installer

    Private components As IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' The base Install runs first, so the installer's own state is recorded before COM
        ' registration starts.
        MyBase.Install(stateSaver)
        Dim regsrv As RegistrationServices = New RegistrationServices()
        ' SetCodeBase writes the assembly's file path into the registry so COM can load it from
        ' its install folder.
        regsrv.RegisterAssembly(Me.GetType().Assembly, AssemblyRegistrationFlags.SetCodeBase)
    End Sub


    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)
        Dim regsrv As RegistrationServices = New RegistrationServices()
        regsrv.UnregisterAssembly(Me.GetType().Assembly)
    End Sub
End Class
