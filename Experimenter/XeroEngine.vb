' Connects to Xero through an OAuth 1.0a public-application flow and writes organisation and
' invoice data to the console. The constructor calls CreateRepository, which gets a request token,
' opens the authorization page in the browser, asks the user for the code and exchanges it for an
' access token. ExerciseOrganisation then reads data through such a repository.
Imports XeroApi.OAuth
Imports XeroApi.Model
Imports XeroApi
Imports DevDefined.OAuth
Imports DevDefined.OAuth.Consumer
Imports DevDefined.OAuth.Framework
Imports DevDefined.OAuth.Logging
Imports DevDefined.OAuth.Storage.Basic

Public Class XeroEngine


    Private Const UserAgent As String = "TorbeVio Experimenter"
    Private Const ConsumerKey As String = "YOUR_CONSUMER_KEY"
    Private Const ConsumerSecret As String = "YOUR_CONSUMER_SECRET"
    Private _Repo As XeroApi.Repository
    ''' <summary>
    ''' Is Nothing when the user cancelled or left the code prompt empty, or when the token exchange
    ''' failed, so callers must check it before use.
    ''' </summary>
    Public Property Repo() As XeroApi.Repository
        Get
            Return _Repo
        End Get
        Set(value As XeroApi.Repository)
            _Repo = value
        End Set
    End Property


    Public Sub New()
        Repo = CreateRepository()
    End Sub

    ''' <summary>
    ''' Prints invoices of type ACCREC first, then all others. Together the two loops cover every
    ''' invoice exactly once, and the Invoices collection is enumerated twice.
    ''' </summary>
    Public Sub ExerciseOrganisation(repository As Repository)

        Dim organisation As Organisation = repository.Organisation
        Console.WriteLine("You are currently connected to {0}", organisation.Name)

        Dim payables = repository.Invoices.Where(Function(invoices) invoices.Type = "ACCREC")

        For Each invoice As Invoice In payables

            Console.WriteLine("Invoice {0} is at status {1}", invoice.InvoiceNumber, invoice.Status)

        Next

        Dim receivables = repository.Invoices.Where(Function(invoices) invoices.Type <> "ACCREC")

        For Each invoice As Invoice In receivables

            Console.WriteLine("Invoice {0} is at status {1}", invoice.InvoiceNumber, invoice.Status)

        Next

    End Sub

    Public Function CreateRepository() As XeroApi.Repository

        ' The in-memory token store lasts only for this process, so each new XeroEngine repeats
        ' the browser authorization.
        Dim session As IOAuthSession =
            New XeroApiPublicSession(UserAgent,
                ConsumerKey,
                ConsumerSecret,
                New InMemoryTokenRepository())

        session.MessageLogger = New DebugMessageLogger()

        Dim requestToken As RequestToken = session.GetRequestToken()
        Console.WriteLine("Request Token Key: {0}", requestToken.Token)

        Dim authorisationUrl As String = session.GetUserAuthorizationUrl()
        ' Starting a URL opens it in the default browser, where the user gets the code to type
        ' into the input box below.
        Process.Start(authorisationUrl)

        Console.WriteLine("Please input the code you were given in Xero:")

        Dim verificationCode As String = InputBox("Xero authorisation code", "Xero Authorisation")

        ' InputBox returns an empty string when the user cancels, so cancelling and blank input
        ' both end the flow with Nothing.
        If String.IsNullOrEmpty(verificationCode) Then
            Console.WriteLine("You didn't type a verification code!")
            Return Nothing
        End If

        Dim accessToken As AccessToken
        Try
            ' Trim drops spaces copied around the code. A rejected code raises OAuthException,
            ' which is reported and yields Nothing.
            accessToken = session.ExchangeRequestTokenForAccessToken(verificationCode.Trim())
        Catch ex As OAuthException
            Console.WriteLine("An OAuthException was caught:")
            Console.WriteLine(ex.Report)
            Return Nothing
        End Try

        ' (Should be) Ready to call the API now...
        Console.WriteLine("Access Token Key: {0}", accessToken.Token)
        Console.WriteLine("Access Token Lasts for: {0}", accessToken.TokenTimespan)

        ' The repository wraps the same session that performed the token exchange.
        Return New Repository(session)

    End Function

End Class
