' Stand-in for the .NET Framework's installutil. Mono's runs only the top installer of an
' assembly, and Mono's Installer.Install and Uninstall are empty, so the installers it holds
' (a ServiceInstaller, say) never run. This one runs every RunInstaller class as the .NET Framework
' does: an installer's BeforeInstall, its own Install, the installers it holds, then its
' AfterInstall; /u uninstalls the same way, the held installers in reverse order.
'   mono InstallUtil.exe [/u] ASSEMBLY
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Reflection

Module InstallUtil

    Function Main(ByVal args() As String) As Integer
        Dim uninstall As Boolean = args.Any(Function(a) {"/u", "/uninstall", "-u"}.Contains(a.ToLowerInvariant()))
        Dim assemblyPath As String = IO.Path.GetFullPath(args.Last())
        Dim context As New InstallContext()
        context.Parameters("assemblypath") = assemblyPath
        For Each type As Type In Assembly.LoadFrom(assemblyPath).GetTypes()
            Dim run As RunInstallerAttribute = type.GetCustomAttribute(Of RunInstallerAttribute)()
            If run Is Nothing OrElse Not run.RunInstaller OrElse Not GetType(Installer).IsAssignableFrom(type) Then Continue For
            Dim installer As Installer = DirectCast(Activator.CreateInstance(type), Installer)
            Try
                If uninstall Then RunUninstall(installer, context, New Hashtable) Else RunInstall(installer, context, New Hashtable)
            Catch ex As TargetInvocationException
                Console.Error.WriteLine("{0}: {1} failed: {2}", type.FullName, If(uninstall, "uninstall", "install"), ex.InnerException.Message)
                Return 1
            End Try
            Console.WriteLine("{0}: {1} done.", type.FullName, If(uninstall, "uninstall", "install"))
        Next
        Return 0
    End Function

    Private Sub Raise(ByVal installer As Installer, ByVal handler As String, ByVal state As IDictionary)
        GetType(Installer).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(installer, {state})
    End Sub

    Private Sub RunInstall(ByVal installer As Installer, ByVal context As InstallContext, ByVal state As IDictionary)
        installer.Context = context
        Raise(installer, "OnBeforeInstall", state)
        installer.Install(state)
        For Each held As Installer In installer.Installers
            RunInstall(held, context, state)
        Next
        Raise(installer, "OnAfterInstall", state)
    End Sub

    Private Sub RunUninstall(ByVal installer As Installer, ByVal context As InstallContext, ByVal state As IDictionary)
        installer.Context = context
        Raise(installer, "OnBeforeUninstall", state)
        For Each held As Installer In installer.Installers.Cast(Of Installer)().Reverse()
            RunUninstall(held, context, state)
        Next
        installer.Uninstall(state)
        Raise(installer, "OnAfterUninstall", state)
    End Sub

End Module
