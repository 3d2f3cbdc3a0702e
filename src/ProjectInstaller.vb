Imports System.ComponentModel
Imports System.Configuration.Install

''' <summary>
''' Installer tools only run installers marked RunInstaller(True); without it this service is never
''' registered.
''' </summary>
<RunInstaller(True)> _
    Public Class ProjectInstaller
        Inherits Installer

        Private components As IContainer

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                ' Components are disposed only on an explicit Dispose call, not during
                ' finalization, when managed objects may already be gone; a Nothing container is
                ' skipped.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                ' Finally ensures base disposal still runs if disposing the components throws.
                MyBase.Dispose(disposing)
            End Try
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim serviceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller = New System.ServiceProcess.ServiceProcessInstaller()
            Dim serviceInstaller1 As System.ServiceProcess.ServiceInstaller = New System.ServiceProcess.ServiceInstaller()

            serviceProcessInstaller1.Password = Nothing
            serviceProcessInstaller1.Username = Nothing
            ' 
            ' serviceInstaller1
            ' 
            serviceInstaller1.Description = "Windows Service that will create users that have been imported in bulk into the C" & _
                "UBE system. This windows service uses the CUBE API/web service to achieve this."
            serviceInstaller1.DisplayName = "CUBE User Import"
            serviceInstaller1.ServiceName = "CUBEUserImport"
            serviceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
            ' 
            ' ProjectInstaller
            ' 
            Me.Installers.AddRange(New System.Configuration.Install.Installer() {serviceProcessInstaller1, serviceInstaller1})

        End Sub

        ''' <summary>
        ''' Construction fills Installers with the process installer and the service installer, so
        ''' both are in place before an install tool runs them.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the Component Designer.
            InitializeComponent()

        End Sub

    End Class
