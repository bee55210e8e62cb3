' Stand-in for SKGL (Serial Key Generating Library), which no registry here serves. It does the
' real work with its own key scheme: a key holds its creation date, its number of days and eight
' feature flags, signed with the secret phrase (HMAC-SHA256, truncated), written as Base32 groups.
' Only the members Experimenter calls are here.
Imports System.Security.Cryptography
Imports System.Text

Namespace SKGL

    Public Class SerialKeyConfiguration
        Public Property Features As Boolean() = New Boolean(7) {}
    End Class

    Public Class Generate
        Private ReadOnly _configuration As SerialKeyConfiguration
        Public Property secretPhase As String

        Public Sub New()
            Me.New(New SerialKeyConfiguration)
        End Sub

        Public Sub New(configuration As SerialKeyConfiguration)
            _configuration = configuration
        End Sub

        ''' <summary>A key made today that lasts the given number of days (0 to 65535).</summary>
        Public Function doKey(days As Integer) As String
            If days < 0 OrElse days > UShort.MaxValue Then Throw New ArgumentOutOfRangeException(NameOf(days))
            Return SerialKey.Sign(SerialKey.Payload(Date.Today, days, _configuration.Features), secretPhase)
        End Function
    End Class

    Public Class Validate
        Public Property Key As String
        Public Property secretPhase As String

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Payload() IsNot Nothing
            End Get
        End Property

        ''' <summary>Whole days from today to the creation date plus the key's days; 0 for an invalid key.</summary>
        Public ReadOnly Property DaysLeft As Integer
            Get
                Dim data = Payload()
                If data Is Nothing Then Return 0
                Dim created = SerialKey.Epoch.AddDays(CInt(data(0)) << 8 Or data(1))
                Return (created.AddDays(CInt(data(2)) << 8 Or data(3)) - Date.Today).Days
            End Get
        End Property

        Public ReadOnly Property IsExpired As Boolean
            Get
                Return DaysLeft <= 0
            End Get
        End Property

        ''' <summary>The eight feature flags; all False for an invalid key.</summary>
        Public ReadOnly Property Features As Boolean()
            Get
                Dim data = Payload()
                Dim flags = New Boolean(7) {}
                If data IsNot Nothing Then
                    For i = 0 To 7
                        flags(i) = (data(4) >> i And 1) = 1
                    Next
                End If
                Return flags
            End Get
        End Property

        ''' <summary>The key's five data bytes when its signature matches the secret phrase, else Nothing.</summary>
        Private Function Payload() As Byte()
            Dim data = SerialKey.Decode(Key)
            If data Is Nothing Then Return Nothing
            Dim head = data.Take(5).ToArray()
            Return If(SerialKey.Sign(head, secretPhase) = Key, head, Nothing)
        End Function
    End Class

    ''' <summary>
    ''' The key layout: 2 bytes creation day (days since 2000-01-01), 2 bytes days, 1 byte features,
    ''' then the first 10 bytes of HMAC-SHA256(secret phrase, those 5 bytes); 15 bytes in all, written
    ''' as 24 Base32 characters in four dash-separated groups of six.
    ''' </summary>
    Friend Module SerialKey
        Friend ReadOnly Epoch As New Date(2000, 1, 1)
        Private Const Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"

        Friend Function Payload(created As Date, days As Integer, features As Boolean()) As Byte()
            Dim day = CInt((created - Epoch).TotalDays)
            Dim flags = 0
            For i = 0 To 7
                If features(i) Then flags = flags Or 1 << i
            Next
            Return {CByte(day >> 8), CByte(day And 255), CByte(days >> 8), CByte(days And 255), CByte(flags)}
        End Function

        Friend Function Sign(data As Byte(), secretPhase As String) As String
            Dim mac As Byte()
            Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(If(secretPhase, "")))
                mac = hmac.ComputeHash(data)
            End Using
            Dim bytes = data.Concat(mac.Take(10)).ToArray()
            Dim text As New StringBuilder
            For i = 0 To 23
                If i > 0 AndAlso i Mod 6 = 0 Then text.Append("-"c)
                text.Append(Alphabet(Bit5(bytes, i)))
            Next
            Return text.ToString()
        End Function

        ''' <summary>The 15 bytes written in a key of the right shape, else Nothing.</summary>
        Friend Function Decode(key As String) As Byte()
            If key Is Nothing OrElse key.Length <> 27 Then Return Nothing
            Dim chars = key.Replace("-", "")
            If chars.Length <> 24 Then Return Nothing
            Dim bytes = New Byte(14) {}
            For i = 0 To 23
                Dim v = Alphabet.IndexOf(chars(i))
                If v < 0 Then Return Nothing
                For b = 0 To 4
                    If (v >> (4 - b) And 1) = 1 Then
                        Dim bit = i * 5 + b
                        bytes(bit \ 8) = CByte(bytes(bit \ 8) Or 1 << (7 - bit Mod 8))
                    End If
                Next
            Next
            Return bytes
        End Function

        ''' <summary>The i-th group of five bits, most significant first.</summary>
        Private Function Bit5(bytes As Byte(), i As Integer) As Integer
            Dim v = 0
            For b = 0 To 4
                Dim bit = i * 5 + b
                v = v << 1 Or (bytes(bit \ 8) >> (7 - bit Mod 8) And 1)
            Next
            Return v
        End Function
    End Module

End Namespace
