' Stand-in fitting System.Data.SQLite.EF6's Entity Framework 6 provider (1.0.115.5) to System.Data.SQLite 2.0.4.
' It does the real work: every call goes on to the package's own provider, except two. The provider manifest is
' built without SQLiteConnection.ParseConnectionString(String, Boolean, Boolean), which 2.0.4 no longer has, and
' last_rows_affected() in the generated SQL, a function that the native e_sqlite3 lacks, becomes changes().
Imports System.Data.Common
Imports System.Data.Entity.Core.Common
Imports System.Data.Entity.Core.Common.CommandTrees
Imports System.Reflection

Namespace StandIns
    ''' <summary>
    ''' Named by the program's App.config (codeConfigurationType), so Entity Framework looks for no
    ''' configuration among the program's own types, which under Mono include WPF types it can't load.
    ''' </summary>
    Public Class SQLiteConfiguration
        Inherits System.Data.Entity.DbConfiguration
    End Class

    Public NotInheritable Class SQLiteProviderServices
        Inherits DbProviderServices

        Public Shared ReadOnly Instance As New SQLiteProviderServices()

        Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Private Shared ReadOnly ProviderAssembly As Assembly = GetType(System.Data.SQLite.EF6.SQLiteProviderFactory).Assembly
        Private Shared ReadOnly Inner As DbProviderServices = CType(ProviderAssembly.GetType("System.Data.SQLite.EF6.SQLiteProviderServices").GetField("Instance", Flags).GetValue(Nothing), DbProviderServices)

        Private Shared Function CallInner(name As String, ParamArray args() As Object) As Object
            Return GetType(DbProviderServices).GetMethod(name, Flags, Nothing, Type.GetTypeArray(args), Nothing).Invoke(Inner, args)
        End Function

        Protected Overrides Function GetDbProviderManifestToken(connection As DbConnection) As String
            Return CStr(CallInner("GetDbProviderManifestToken", connection))
        End Function

        ' The manifest's own XML and SetFromOptions, with the token parsed by DbConnectionStringBuilder.
        Protected Overrides Function GetDbProviderManifest(manifestToken As String) As DbProviderManifest
            Dim manifestType = ProviderAssembly.GetType("System.Data.SQLite.EF6.SQLiteProviderManifest")
            Dim manifest = Runtime.Serialization.FormatterServices.GetUninitializedObject(manifestType)
            Dim xml = manifestType.GetMethod("GetProviderManifest", Flags).Invoke(Nothing, Nothing)
            GetType(DbXmlEnabledProviderManifest).GetConstructor(Flags, Nothing, {GetType(Xml.XmlReader)}, Nothing).Invoke(manifest, {xml})

            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = manifestToken}
            Dim options As New SortedList(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each key As String In builder.Keys
                options(key) = CStr(builder(key))
            Next
            manifestType.GetMethod("SetFromOptions", Flags).Invoke(manifest, {options})
            Return CType(manifest, DbProviderManifest)
        End Function

        Protected Overrides Function CreateDbCommandDefinition(providerManifest As DbProviderManifest, commandTree As DbCommandTree) As DbCommandDefinition
            Dim definition = CType(CallInner("CreateDbCommandDefinition", providerManifest, commandTree), DbCommandDefinition)
            Dim command = definition.CreateCommand()
            command.CommandText = command.CommandText.Replace("last_rows_affected()", "changes()")
            Return CreateCommandDefinition(command)
        End Function
    End Class
End Namespace
