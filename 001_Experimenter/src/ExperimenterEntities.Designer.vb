Option Strict On
Option Explicit On

Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Partial Public Class ExperimenterEntities
    Inherits DbContext

    Public Sub New()
        MyBase.New("name=ExperimenterEntities")
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Overridable Property Events() As DbSet(Of [Event])
    Public Overridable Property Images() As DbSet(Of Image)
    Public Overridable Property Outcomes() As DbSet(Of Outcome)
    Public Overridable Property Timeframes() As DbSet(Of Timeframe)
    Public Overridable Property Predictions() As DbSet(Of Prediction)
    Public Overridable Property Prediction_Events() As DbSet(Of Prediction_Events)


End Class
