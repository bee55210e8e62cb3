Imports System.Windows.Media.Imaging
Imports System.IO.Path
''' <summary>
''' Wraps an entity with a display name, its category and the entity context it came from, giving
''' outcomes, experiments and predictions a common shape with a per-category icon.
''' </summary>
Public Class DataObject
    Public Property ObjectName As String
    Public Property Entity As Object
    ''' <summary>
    ''' Values start at 1, so an unset Category of 0 matches none of them.
    ''' </summary>
    Public Enum CategoryName
        Outcomes = 1
        Experiments = 2
        Predictions = 3
    End Enum
    Public Property Category As CategoryName
    Public Property ctx As ExperimenterEntities
    Public Sub New(ByVal ObjectName As String, ByVal Entity As Object, ByVal Category As CategoryName, ByVal ctx As ExperimenterEntities)
        Me.ObjectName = ObjectName
        Me.Entity = Entity
        Me.Category = Category
        Me.ctx = ctx
    End Sub
    ''' <summary>
    ''' Picks a relative image for the category and creates a new BitmapImage on every read. Case
    ''' Else returns Nothing, so a Category of 0 has no icon.
    ''' </summary>
    Public ReadOnly Property Icon As BitmapImage
        Get
            Select Case Category
                Case Is = CategoryName.Experiments
                    Return New BitmapImage(New Uri("img/beaker_icon-007.png", UriKind.Relative))
                Case Is = CategoryName.Outcomes
                    Return New BitmapImage(New Uri("img/target-icon.png", UriKind.Relative))
                Case Is = CategoryName.Predictions
                    Return New BitmapImage(New Uri("img/eightballsml.png", UriKind.Relative))
                Case Else
            End Select
        End Get
    End Property
End Class
