' Entity Framework database-first context over the experiment tables: events and their
' occurrences, outcomes and their figures, timeframes, and predictions with their event links.
Imports System.Data.Entity

Public Class ExperimenterEntities
    Inherits DbContext

    Public Sub New()
        ' The name= form looks the connection string up in the application configuration.
        MyBase.New("name=ExperimenterEntities")
    End Sub

    Public Sub New(connectionStr As String)
        MyBase.New(connectionStr)
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        ' Throwing here stops Entity Framework from building a model from the classes, so the
        ' context works only with a model supplied through its connection string.
        Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
    End Sub

    Public Property Outcome_Data() As DbSet(Of Outcome_Data)
    Public Property Outcomes() As DbSet(Of Outcome)
    Public Property Timeframes() As DbSet(Of Timeframe)

    Public Property Event_Instances() As DbSet(Of Event_Instances)
    Public Property Events() As DbSet(Of [Event])

    Public Property Predictions() As DbSet(Of Prediction)
    Public Property Prediction_Events() As DbSet(Of Prediction_Events)
End Class
