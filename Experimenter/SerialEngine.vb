Imports SKGL
Imports System.IO.Path
''' <summary>
''' Creates and checks license keys through SKGL. Each check builds a new validator from the current
''' SerialKey, so SerialKey must be set before calling isValid, isExpired, DaysRemaining or Expires.
''' </summary>
Public Class SerialEngine
    ''' <summary>
    ''' Secret phrase given to both key generation and validation.
    ''' </summary>
    Dim salt = "SECRET_PHRASE_PLACEHOLDER"
    Public Property SerialKey As String
    ''' <summary>
    ''' Returns a single key with the first feature flag set and 0 as its time argument. Expires
    ''' treats that flag as marking a key that never expires.
    ''' </summary>
    Public Function Generate() As List(Of String)
        Dim keys As New List(Of String)
        Dim skgen As SKGL.Generate
        Dim conf As New SerialKeyConfiguration With {.Features = New Boolean() {True, False, False, False, False, False, False, False}}

        skgen = New SKGL.Generate(conf)
        skgen.secretPhase = salt
        keys.Add(skgen.doKey(0))
        Return keys
    End Function
    Public Function isValid() As Boolean
        Return GetValidate.IsValid
    End Function
    Public Function isExpired()
        Return GetValidate.IsExpired
    End Function
    Private Function GetValidate() As SKGL.Validate
        Dim skVal As New SKGL.Validate
        skVal.Key = SerialKey
        skVal.secretPhase = salt
        Return skVal
    End Function
    ''' <summary>
    ''' Makes a 30-day trial key, stores it in SerialKey and returns it, so the checks can run on it
    ''' at once.
    ''' </summary>
    Public Function GenerateTrial() As String
        Dim sekGen As New SKGL.Generate
        sekGen.secretPhase = salt
        SerialKey = sekGen.doKey(30)
        Return SerialKey
    End Function
    Public Function DaysRemaining() As Integer
        Return GetValidate.DaysLeft
    End Function
    ''' <summary>
    ''' Returns True unless the key's first feature flag is set. Generate sets that flag, so its
    ''' keys report False here.
    ''' </summary>
    Public ReadOnly Property Expires() As Boolean
        Get
            Dim v = GetValidate()
            If v.Features.First = True Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

End Class
