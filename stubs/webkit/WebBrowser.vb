' Stand-in for a browser engine, which Debian does not ship for Mono: Mono's WebBrowser control loads it from
' mono-webkit.dll when MONO_BROWSER_ENGINE=webkit. It fetches the page and takes its title; it draws nothing.
Namespace Mono.WebKit

    ' The control casts this class to IWebBrowser, and what it hands out to IDocument and INavigation;
    ' Engine answers their members by name.
    <Engine>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    Public Class EngineAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return New Engine(serverType).GetTransparentProxy()
        End Function
    End Class

    Public Class Engine
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private control As Windows.Forms.WebBrowser
        Private loadFinished As LoadFinishedEventHandler
        Private title As String
        Private loads As Integer

        Public Sub New(serverType As Type)
            MyBase.New(serverType)
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return True
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then
                Return EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, GetTransparentProxy())
            End If
            Dim [call] = DirectCast(msg, IMethodCallMessage)
            Dim result As Object = Nothing
            Select Case [call].MethodName
                Case "Load"
                    control = Windows.Forms.Control.FromHandle([call].Args(0))
                    AddHandler control.DocumentCompleted, AddressOf ReadDocument
                    ' As the process exits, Mono finalizes the control, and forms left undisposed such as a message
                    ' box, which lay out their owner again; the proxy cannot be called then, so it is left out.
                    GC.SuppressFinalize(control)
                    AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() control.Parent?.SuspendLayout()
                    result = True
                Case "add_LoadFinished"
                    loadFinished = [call].Args(0)
                Case "get_Navigation", "get_Document"
                    result = GetTransparentProxy()
                Case "Go"
                    Go([call].Args(0))
                Case "get_Title"
                    result = title
            End Select
            Return New ReturnMessage(result, Nothing, 0, Nothing, [call])
        End Function

        ' A load finishes later on the control's thread, as in a browser; a newer Go replaces one still pending.
        Private Sub Go(target As String)
            loads += 1
            Dim load = loads
            control.BeginInvoke(Sub() If load = loads Then Finish(target))
        End Sub

        Private Sub Finish(target As String)
            Dim html = ""
            If Not target.StartsWith("about:") Then
                Try
                    html = New WebClient().DownloadString(target)
                Catch ex As WebException
                End Try
            End If
            Dim found = Regex.Match(html, "<title>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            title = If(found.Success, found.Groups(1).Value.Trim(), target)
            loadFinished(GetTransparentProxy(), New LoadFinishedEventArgs(target))
            ' A page navigates on through a refresh, here at once, whatever its delay.
            found = Regex.Match(html, "<meta http-equiv=""refresh"" content=""\d*;\s*url=(.*?)""", RegexOptions.IgnoreCase)
            If found.Success Then Go(found.Groups(1).Value)
        End Sub

        ' Mono's control has DocumentTitle only once its Document was read after a load; a browser needs no
        ' such read, so it is done here, before the program's own handler runs.
        Private Sub ReadDocument(sender As Object, e As EventArgs)
            Dim document = control.Document
        End Sub
    End Class
End Namespace
