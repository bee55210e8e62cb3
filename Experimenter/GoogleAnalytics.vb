' Wraps a Google Analytics v3 service client that signs in through OAuth2 as a native application.
' The constructor builds the service with an authenticator whose callback, GetAuthorization, first
' tries a cached refresh token and falls back to asking the user interactively, storing the new
' state for later runs. After construction, Profiles lists the profiles the user can reach, and
' GetData runs a report query against one of them.
Imports Google.Apis.Analytics.v3
Imports Google.Apis.Analytics.v3.Data
Imports Google.Apis.Authentication
Imports Google.Apis.Authentication.OAuth2
Imports Google.Apis.Authentication.OAuth2.DotNetOpenAuth
Imports Google.Apis.Samples.Helper
Imports Google.Apis.Services
Imports Google.Apis.Util

Public Class GoogleAnalytics
    Private data As New List(Of Double)
    Private _service As AnalyticsService

    ''' <summary>
    ''' The authenticator calls back into GetAuthorization whenever the service library needs an
    ''' authorization state.
    ''' </summary>
    Private Shared Function CreateAuthenticator() As IAuthenticator
        Dim provider = New NativeApplicationClient(GoogleAuthenticationServer.Description)
        provider.ClientIdentifier = ClientCredentials.ClientID
        provider.ClientSecret = ClientCredentials.ClientSecret
        Return New OAuth2Authenticator(Of NativeApplicationClient)(provider, AddressOf GetAuthorization)
    End Function

    ''' <summary>
    ''' Any exception while reading the cache, or a protocol error while refreshing, falls through
    ''' to interactive authorization. The resulting state is then cached under the same pass and key
    ''' that the lookup uses.
    ''' </summary>
    Private Shared Function GetAuthorization(client As NativeApplicationClient) As DotNetOpenAuth.OAuth2.IAuthorizationState
        ' Check if there is a cached refresh token available.
        Dim state As DotNetOpenAuth.OAuth2.IAuthorizationState = Nothing ' Results
        Dim pass As String = "TorbeVioExperiment"
        Dim scopes As String = "https://www.googleapis.com/auth/analytics"
        Try

            state = AuthorizationMgr.GetCachedRefreshToken(pass, "YOUR_TOKEN_CACHE_KEY")


            If state IsNot Nothing Then
                ' Yes - we are done.
                Try
                    ' A successful refresh returns here and skips the user prompt. A
                    ' ProtocolException from a rejected refresh is swallowed, so control continues
                    ' to the interactive request below.
                    client.RefreshToken(state)
                    Return state

                Catch ex As DotNetOpenAuth.Messaging.ProtocolException

                End Try
            End If
        Catch ex As Exception

        End Try


        ' Retrieve the authorization from the user.
        state = AuthorizationMgr.RequestNativeAuthorization(client, scopes)
        AuthorizationMgr.SetCachedRefreshToken(pass, "YOUR_TOKEN_CACHE_KEY", state)
        Return state
    End Function

    ''' <summary>
    ''' The property is untyped and returns Object. Each read runs a blocking network request, with
    ''' "~all" for both account and web property so profiles across all of them are listed.
    ''' </summary>
    Public ReadOnly Property Profiles
        Get
            Dim req = _service.Management.Profiles.List("~all", "~all").Execute
            Return req.Items
        End Get
    End Property

    Public Function GetData(startDate As Date, endDate As Date, metrics As String, dimensions As String, profileID As String, Optional filters As String = Nothing) As GaData
        ' Only the date part of each Date is sent, formatted as yyyy-MM-dd, so any time of day is
        ' dropped.
        Dim req = _service.Data.Ga.Get(profileID, startDate.ToString("yyyy-MM-dd"), endDate.ToString("yyyy-MM-dd"), metrics)
        req.Dimensions = dimensions
        ' When filters is Nothing, the request keeps no filter and the query returns unfiltered
        ' rows.
        If filters IsNot Nothing Then
            req.Filters = filters
        End If

        Return req.Execute
    End Function

    Public Sub New()
        _service = New AnalyticsService(New BaseClientService.Initializer() With {
            .Authenticator = CreateAuthenticator(),
            .ApplicationName = "TorbeVio Experimenter"
            })

    End Sub
End Class

''' <summary>
''' Holds the client identity that CreateAuthenticator reads. The private constructor means the type
''' is used only through its shared fields.
''' </summary>
Friend NotInheritable Class ClientCredentials
    Public Shared ReadOnly ClientID As String = "YOUR_CLIENT_ID"
    Public Shared ReadOnly ClientSecret As String = "YOUR_CLIENT_SECRET"
    Public Shared ReadOnly ApiKey As String = "YOUR_API_KEY"

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Runs once, before the first access to any shared field, so the check happens as soon as
    ''' CreateAuthenticator reads ClientID.
    ''' </summary>
    Shared Sub New()
        ReflectionUtils.VerifyCredentials(GetType(ClientCredentials))
    End Sub
End Class
