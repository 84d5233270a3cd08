Imports Welralix.DAL
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net
Imports System.Net.Http

''' <summary>
''' Supplies the database connection and the remote license lookup. The constructor resolves all
''' connection fields once, and each GetDatabaseConnection call reuses them.
''' </summary>
Friend Class ConexaoClientes
    Private _dataSource As String
    Private _initialCatalog As String
    Private _userId As String
    Private _password As String

    ''' <summary>
    ''' These bytes are turned back into ASCII strings in the constructor. _ds is used only when
    ''' both address services fail.
    ''' </summary>
    Private _ds As Byte() = Encoding.ASCII.GetBytes("sql-server.example")
    Private _ic As Byte() = Encoding.ASCII.GetBytes("YOUR_DATABASE")
    Private _ui As Byte() = Encoding.ASCII.GetBytes("YOUR_USER_ID")
    Private _pw As Byte() = Encoding.ASCII.GetBytes("YOUR_PASSWORD")

    ''' <summary>
    ''' Construction does network calls to resolve the server address, so every new instance,
    ''' including the field initializer in Cliente, waits on those requests.
    ''' </summary>
    Sub New()
        _dataSource = ObterEnderecoSqlServer()
        _initialCatalog = Encoding.ASCII.GetString(_ic)
        _userId = Encoding.ASCII.GetString(_ui)
        _password = Encoding.ASCII.GetString(_pw)
    End Sub

    ''' <summary>
    ''' Returns an already opened database. Callers own it and dispose it through Using, as Cliente
    ''' does.
    ''' </summary>
    Public Function GetDatabaseConnection() As AdoNetDatabase
        Dim adoNetDatabase = New AdoNetDatabase()
        adoNetDatabase.OpenDatabase($"Data Source={_dataSource};" &
            $"Initial Catalog={_initialCatalog};" &
            $"User ID={_userId};" &
            $"Password={_password}")

        Return adoNetDatabase
    End Function

    ''' <summary>
    ''' Returns True when the service replied with 200 and the body was read, whether or not days
    ''' are available. nrDiasDisponiveis is zeroed first, so every False result leaves it at 0.
    ''' </summary>
    Public Function GetLicenseInfoFromAws(identCliente As String, senhaCliente As String, ByRef nrDiasDisponiveis As Integer) As Boolean
        nrDiasDisponiveis = 0

        Dim pid As Integer = 0 ' Produto esocial

        ' The volume serial of drive C: is sent as hdsn, tying the request to this machine.
        Dim hdsn As Integer = PegarNumeroSerialHd()

        Dim values = New Dictionary(Of String, String) From {
            {"cid", identCliente},
            {"pk", senhaCliente},
            {"pv", Application.ProductVersion},
            {"pid", CStr(pid)},
            {"hdsn", CStr(hdsn)}
        }

        Dim cliente = New HttpClient()
        Dim content = New FormUrlEncodedContent(values)

        Dim login = "https://your-api-id.execute-api.us-east-1.amazonaws.com/Prod/api/Licenses"

        Dim response As HttpResponseMessage
        Try
            response = cliente.PostAsync(login, content).Result
        Catch ex As Exception
            Return False
        End Try

        ' Any status other than 200 returns False, which sends Cliente to its database check.
        If response.StatusCode <> HttpStatusCode.OK Then Return False

        Dim jsonStr As String

        Try
            jsonStr = response.Content.ReadAsStringAsync().Result
        Catch ex As Exception
            Return False
        End Try

        Dim jss = New System.Web.Script.Serialization.JavaScriptSerializer()
        ' The body must be a flat JSON object with string values, for example {"daysNewKey":"30"}.
        Dim license = jss.Deserialize(Of Dictionary(Of String, String))(jsonStr)

        ' A hired-licenses value of 0 returns True with zero days, so Cliente records a successful
        ' lookup without eSocial rights.
        If license.ContainsKey("productHiredLicenses") AndAlso Val(license("productHiredLicenses")) = 0 Then
            Return True
        End If

        ' Keys are tried in order and the first positive value wins. With daysNewKey "0" and
        ' daysNewKeySpecialRule "15" the result is 15. With daysNewKey "30" the loop stops at 30.
        ' Val returns 0 for non-numeric text.
        Dim keys As String() = New String() {"daysNewKey", "daysNewKeySpecialRule"}
        For Each key In keys
            If license.ContainsKey(key) Then
                nrDiasDisponiveis = CInt(Val(license(key)))
            End If
            If nrDiasDisponiveis > 0 Then Exit For
        Next

        Return True
    End Function

    ''' <summary>
    ''' Tries the first endpoint, then the second, then falls back to the built-in address. A
    ''' service reply must be a JSON array of byte values, which is decoded as ASCII text.
    ''' </summary>
    Private Function ObterEnderecoSqlServer() As String

        Dim url1 = New Uri("https://services1.example/api/datasource")
        Dim url2 = New Uri("https://services2.example/api/datasource")

        ' Gives the system proxy the current Windows user's credentials so both requests can pass
        ' an authenticating proxy.
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        If proxy IsNot Nothing Then
            proxy.Credentials = CredentialCache.DefaultCredentials
        End If

        Dim serviceAccess As String

        Using webClient As WebClient = New WebClient
            'WebClient Proxy Property. 
            'Important: Right after setting "DefaultCredentials=True". 
            webClient.Proxy = proxy

            'Set our request's headers.  
            webClient.Headers("Accept") = "application/json"


            Try
                serviceAccess = webClient.DownloadString(url1)
            Catch
                Try
                    serviceAccess = webClient.DownloadString(url2)
                Catch
                    Return Encoding.ASCII.GetString(_ds)
                End Try
            End Try

        End Using

        Dim jss = New System.Web.Script.Serialization.JavaScriptSerializer
        Dim source As Byte() = jss.Deserialize(Of Byte())(serviceAccess)

        Return Encoding.ASCII.GetString(source)

    End Function

    ''' <summary>
    ''' Passes empty buffers with zero sizes, so only the serial number is read. If the call fails,
    ''' ret stays 0 and 0 is sent.
    ''' </summary>
    Private Function PegarNumeroSerialHd() As Integer
        Dim sSerNum As String
        Dim ret As Integer
        sSerNum = "C:\"
        GetVolumeInformation(sSerNum, "", 0, ret, 0, 0, "", 0)
        PegarNumeroSerialHd = ret
    End Function

    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer

End Class
