' Holds process-wide proxy settings in shared fields and turns them into a proxy for outgoing web
' requests. Callers set ProxyMode and the address, port and credential properties first. GetProxy
' then returns a proxy, and SetProxy assigns the same kind of proxy straight to a request.
' Automatic mode uses the system proxy with default credentials, and manual mode builds a proxy
' from the stored address.
Imports System.Net
Public Class Proxy
	Public Enum TipoProxy
		Nessuno
		Automatico
		Manuale
	End Enum

	''' <summary>
	''' With the default of Nessuno, GetProxy returns Nothing and SetProxy leaves the request's
	''' proxy unchanged.
	''' </summary>
	Private Shared mProxyMode As TipoProxy = TipoProxy.Nessuno
	Private Shared mProxyAddress As String = ""
	''' <summary>
	''' When the port is empty, no colon suffix is added, so the scheme's default port applies.
	''' </summary>
	Private Shared mProxyPort As String = ""
	Private Shared mProxyUsername As String = ""
	Private Shared mProxyPassword As String = ""

	Public Shared Property ProxyMode As TipoProxy
		Get
			Return mProxyMode
		End Get
		Set(value As TipoProxy)
			mProxyMode = value
		End Set
	End Property

	Public Shared Property ProxyAddress As String
		Get
			Return mProxyAddress
		End Get
		Set(value As String)
			mProxyAddress = value
		End Set
	End Property

	Public Shared Property ProxyPort As String
		Get
			Return mProxyPort
		End Get
		Set(value As String)
			mProxyPort = value
		End Set
	End Property

	Public Shared Property ProxyUsername As String
		Get
			Return mProxyUsername
		End Get
		Set(value As String)
			mProxyUsername = value
		End Set
	End Property

	Public Shared Property ProxyPassword As String
		Get
			Return mProxyPassword
		End Get
		Set(value As String)
			mProxyPassword = value
		End Set
	End Property

	Public Shared Function GetProxy() As IWebProxy
		Dim oProxy As IWebProxy = Nothing
		If mProxyMode = TipoProxy.Automatico Then
			Dim oTmpProxy As IWebProxy = WebRequest.GetSystemWebProxy()
			oTmpProxy.Credentials = CredentialCache.DefaultCredentials
			oProxy = oTmpProxy
		ElseIf mProxyMode = TipoProxy.Manuale Then
			Dim oTmpProxy As New WebProxy()
			Dim strConnessione As String = mProxyAddress & IIf(mProxyPort = "", "", ":" & mProxyPort)
			' An address without a scheme, a plain host name or IP address, is taken as http.
			Dim tmpUri As New Uri(IIf(strConnessione.Contains("://"), "", "http://") & strConnessione)
			oTmpProxy.Address = tmpUri
			' Credentials are attached only when a username is set; the password is then passed as
			' it is, even if empty.
			If mProxyUsername <> "" Then
				oTmpProxy.Credentials = New NetworkCredential(mProxyUsername, mProxyPassword)
			End If
			oProxy = oTmpProxy
		End If
		Return oProxy
	End Function

	''' <summary>
	''' Follows the same branches as GetProxy but assigns the proxy to the request, so the request
	''' must not be Nothing in either proxy mode.
	''' </summary>
	Public Shared Sub SetProxy(ByRef oWebRequest As HttpWebRequest)
		If mProxyMode = TipoProxy.Automatico Then
			Dim oTmpProxy As IWebProxy = WebRequest.GetSystemWebProxy()
			oTmpProxy.Credentials = CredentialCache.DefaultCredentials
			oWebRequest.Proxy = oTmpProxy
		ElseIf mProxyMode = TipoProxy.Manuale Then
			Dim oTmpProxy As New WebProxy()
			Dim strConnessione As String = mProxyAddress & IIf(mProxyPort = "", "", ":" & mProxyPort)
			' An address without a scheme, a plain host name or IP address, is taken as http.
			Dim tmpUri As New Uri(IIf(strConnessione.Contains("://"), "", "http://") & strConnessione)
			oTmpProxy.Address = tmpUri
			If mProxyUsername <> "" Then
				oTmpProxy.Credentials = New NetworkCredential(mProxyUsername, mProxyPassword)
			End If
			oWebRequest.Proxy = oTmpProxy
		End If
	End Sub
End Class
