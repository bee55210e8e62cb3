' Stand-in for the old Google API client (Analytics v3 service, OAuth2 sign-in through
' DotNetOpenAuth, and the samples' helpers), which no registry here serves. It is plain: it makes
' no network calls; sign-in and every service request end with a NotSupportedException that says so.
' Only the members Experimenter calls are here.

Namespace DotNetOpenAuth.OAuth2
    Public Interface IAuthorizationState
    End Interface
End Namespace

Namespace DotNetOpenAuth.Messaging
    Public Class ProtocolException
        Inherits Exception
    End Class
End Namespace

Namespace Google.Apis.Authentication
    Public Interface IAuthenticator
    End Interface
End Namespace

Namespace Google.Apis.Authentication.OAuth2
    Public NotInheritable Class GoogleAuthenticationServer
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Description As String = "Google OAuth 2.0 authorization server"
    End Class

    Public Class OAuth2Authenticator(Of T)
        Implements IAuthenticator

        ''' <summary>
        ''' Both arguments are ignored in this stub, whereas the real authenticator keeps the client
        ''' and calls authProvider to get its authorization state.
        ''' </summary>
        Public Sub New(client As T, authProvider As Func(Of T, Global.DotNetOpenAuth.OAuth2.IAuthorizationState))
        End Sub
    End Class
End Namespace

Namespace Google.Apis.Authentication.OAuth2.DotNetOpenAuth
    Public Class NativeApplicationClient
        Public Property ClientIdentifier As String
        Public Property ClientSecret As String

        Public Sub New(description As String)
        End Sub

        Public Sub RefreshToken(state As Global.DotNetOpenAuth.OAuth2.IAuthorizationState)
            Throw New NotSupportedException(Google.Apis.Services.BaseClientService.NotAvailable)
        End Sub
    End Class
End Namespace

Namespace Google.Apis.Samples.Helper
    Public NotInheritable Class AuthorizationMgr
        Private Sub New()
        End Sub

        ''' <summary>Nothing is cached: always Nothing.</summary>
        Public Shared Function GetCachedRefreshToken(pass As String, key As String) As Global.DotNetOpenAuth.OAuth2.IAuthorizationState
            Return Nothing
        End Function

        Public Shared Function RequestNativeAuthorization(client As Google.Apis.Authentication.OAuth2.DotNetOpenAuth.NativeApplicationClient, ParamArray scopes As String()) As Global.DotNetOpenAuth.OAuth2.IAuthorizationState
            Throw New NotSupportedException(Google.Apis.Services.BaseClientService.NotAvailable)
        End Function

        ''' <summary>
        ''' Stores nothing in this stub, so GetCachedRefreshToken cannot return a state saved here,
        ''' unlike the samples helper, which keeps the state for a later call.
        ''' </summary>
        Public Shared Sub SetCachedRefreshToken(pass As String, key As String, state As Global.DotNetOpenAuth.OAuth2.IAuthorizationState)
        End Sub
    End Class
End Namespace

Namespace Google.Apis.Util
    Public NotInheritable Class ReflectionUtils
        Private Sub New()
        End Sub

        ''' <summary>Nothing to check: this stand-in never signs in.</summary>
        Public Shared Sub VerifyCredentials(credentials As Type)
        End Sub
    End Class
End Namespace

Namespace Google.Apis.Services
    Public MustInherit Class BaseClientService
        Friend Const NotAvailable As String = "Google sign-in and the Google Analytics v3 service are not available in this build: the old Google client is a stand-in and nothing was fetched."

        Public Class Initializer
            Public Property Authenticator As Google.Apis.Authentication.IAuthenticator
            Public Property ApplicationName As String
        End Class
    End Class
End Namespace

Namespace Google.Apis.Analytics.v3
    Public Class AnalyticsService
        Inherits Google.Apis.Services.BaseClientService

        Public ReadOnly Property Management As New ManagementResource
        Public ReadOnly Property Data As New DataResource

        ''' <summary>
        ''' The initializer is ignored in this stub, so neither its Authenticator nor its
        ''' ApplicationName reaches any request.
        ''' </summary>
        Public Sub New(initializer As Initializer)
        End Sub
    End Class

    Public Class ManagementResource
        Public ReadOnly Property Profiles As New ProfilesResource
    End Class

    Public Class ProfilesResource
        Public Function List(accountId As String, webPropertyId As String) As ListRequest
            Return New ListRequest
        End Function

        Public Class ListRequest
            Public Function Execute() As Google.Apis.Analytics.v3.Data.Profiles
                Throw New NotSupportedException(Google.Apis.Services.BaseClientService.NotAvailable)
            End Function
        End Class
    End Class

    Public Class DataResource
        Public ReadOnly Property Ga As New GaResource
    End Class

    Public Class GaResource
        Public Function [Get](ids As String, startDate As String, endDate As String, metrics As String) As GetRequest
            Return New GetRequest
        End Function

        Public Class GetRequest
            Public Property Dimensions As String
            Public Property Filters As String

            Public Function Execute() As Google.Apis.Analytics.v3.Data.GaData
                Throw New NotSupportedException(Google.Apis.Services.BaseClientService.NotAvailable)
            End Function
        End Class
    End Class
End Namespace

Namespace Google.Apis.Analytics.v3.Data
    Public Class Profile
        Public Property Id As String
        Public Property Name As String
    End Class

    Public Class Profiles
        Public Property Items As IList(Of Profile)
    End Class

    Public Class GaData
        Public Property Rows As IList(Of IList(Of String))
    End Class
End Namespace
