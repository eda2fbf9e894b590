' Stand-in for the MindFusion diagramming control: it keeps the links it is given, and draws and
' arranges nothing.
Namespace MindFusion.Diagramming
    ''' <summary>
    ''' The bounds are ignored and the node is added to no collection, whereas MindFusion's factory
    ''' places it at those bounds and adds it to the diagram.
    ''' </summary>
    Public Class Diagram
        Public Property DefaultShape As Object
        Public ReadOnly Property Factory As New Factory With {.diagram = Me}
        Public ReadOnly Property Links As New List(Of DiagramLink)

        Public Sub ResizeToFitItems(margin As Double)
        End Sub
    End Class

    Public Class Factory
        Friend diagram As Diagram

        Public Function CreateShapeNode(x As Double, y As Double, width As Double, height As Double) As ShapeNode
            Return New ShapeNode()
        End Function

        Public Function CreateDiagramLink(origin As ShapeNode, destination As ShapeNode) As DiagramLink
            Dim link As New DiagramLink With {.Origin = origin, .Destination = destination}
            diagram.Links.Add(link)
            Return link
        End Function
    End Class

    Public Class DiagramItem
        Inherits DependencyObject
        Public Shared ReadOnly BrushProperty As New Object

        Public Property Brush As Brush
            Get
                Return If(Values.ContainsKey(BrushProperty), Values(BrushProperty), Nothing)
            End Get
            Set(value As Brush)
                Values(BrushProperty) = value
            End Set
        End Property
    End Class

    Public Class ShapeNode
        Inherits DiagramItem
        Public Property Text As String

        Public Sub ResizeToFitText()
        End Sub
    End Class

    Public Class DiagramLink
        Inherits DiagramItem
        Public Property Origin As ShapeNode
        Public Property Destination As ShapeNode
    End Class

    Public Class Shapes
        Public Shared ReadOnly Rectangle As New Object
    End Class

    Public Class Brushes
        Public Shared ReadOnly Red As New Brush
    End Class
End Namespace

Namespace MindFusion.Diagramming.Layout
    Public Class SpringLayout
        Public Property EnableClusters As Boolean
        Public Property IterationCount As Integer

        Public Sub Arrange(diagram As Diagram)
        End Sub
    End Class
End Namespace
