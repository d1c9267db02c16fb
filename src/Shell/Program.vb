Imports System.IO
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.SystemAdminCSProxyService
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.ZipCodeLookUpController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.CacheConfigController.Interface.Services

''' <summary>
''' The start: the root WorkItem with the services, the main window, and the Organizations
''' screen built through the WorkItem and shown inside the window.
''' </summary>
Public Module Program

    ''' <summary>
    ''' Loads both data files from the program's folder, builds the shell, and runs the message loop
    ''' until the shell closes.
    ''' </summary>
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Application.Run(Start(XElement.Load(Path.Combine(folder, "AppData.xml")), New SystemAdminClinicService(Path.Combine(folder, "Organizations.xml"))))
    End Sub

    ''' <summary>
    ''' Takes the data and server as arguments, so the same wiring works with any data element and
    ''' server implementation.
    ''' </summary>
    Public Function Start(ByVal data As XElement, ByVal server As ISystemAdminClinicService) As ShellForm
        Dim root As New WorkItem
        ' Every service is registered before any form is built, because building fills
        ' ServiceDependency members from Services and throws when one is missing.
        root.Services.Add(Of ISystemAdminClinicService)(server)
        root.Services.Add(Of IEntityTranslatorService)(New EntityTranslatorService())
        root.Services.Add(Of ISystemParameterService)(New SystemParameterService(data))
        root.Services.Add(Of IZipCodeService)(New ZipCodeService(data))
        root.Services.Add(Of ILocalAgencyService)(New LocalAgencyService(data))
        root.Services.Add(Of ICodeService)(New CodeService(data))
        root.Services.Add(Of ILoginService)(New LoginService(data))
        root.Services.Add(Of ISecurityService)(New SecurityService(data))
        root.Services.Add(Of IErrorMessageService)(New ErrorMessageService(data))
        ' Its constructor already calls the server, so the organizations are loaded here.
        root.Services.Add(Of ICacheConfigService)(New CacheConfigService(server))

        ' Building the shell injects its WorkItem and registers its published events and
        ' subscriptions with the event broker.
        Dim shell As ShellForm = root.Items.AddNew(Of ShellForm)()
        ' Registered only after it exists, so objects built later, such as the view, can receive
        ' it by injection.
        root.Services.Add(Of ShellForm)(shell)
        Dim view As Organizations = root.Items.AddNew(Of Organizations)()
        view.ViewName = "Organizations"
        ' The shell is shown before the view is placed inside it.
        shell.Show()
        shell.ShowView(view)
        Return shell
    End Function

End Module
