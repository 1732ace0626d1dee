' Stand-in for the host's text styles, block definitions, text alignment and transactions
' (Autodesk.AutoCAD.DatabaseServices, GraphicsInterface): the members the junction marks use.
' Fonts and screen updates are the host's rendering and are only kept, not drawn.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.GraphicsInterface
    Public Structure FontDescriptor
        Public ReadOnly Property TypeFace As String
        Public ReadOnly Property Bold As Boolean
        Public ReadOnly Property Italic As Boolean
        Public ReadOnly Property CharacterSet As Integer
        Public ReadOnly Property PitchAndFamily As Integer
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = typeFace : Me.Bold = bold : Me.Italic = italic : Me.CharacterSet = characterSet : Me.PitchAndFamily = pitchAndFamily
        End Sub
    End Structure
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class TextStyleTableRecord
        Public Property Font As GraphicsInterface.FontDescriptor
    End Class

    Partial Public Class Entity
        ''' <summary>Asks the host to redraw the entity; nothing is drawn here.</summary>
        Public Sub RecordGraphicsModified(setModified As Boolean)
        End Sub
    End Class

    Partial Public Class Transaction
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return manager
            End Get
        End Property
    End Class

    Partial Public Class DBText
        ''' <summary>
        ''' Places the text's start so that the point its justification names (centre, right end,
        ''' middle, top) falls on AlignmentPoint; left/base text keeps its Position.
        ''' </summary>
        Public Sub AdjustAlignment(db As Database)
            If HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase Then Return
            Dim w = Height * WidthFactor * 0.8 * TextString.Length
            Dim dx = 0.0, dy = 0.0
            Select Case HorizontalMode
                Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : dx = -w / 2
                Case TextHorizontalMode.TextRight : dx = -w
            End Select
            Select Case VerticalMode
                Case TextVerticalMode.TextVerticalMid : dy = -Height / 2
                Case TextVerticalMode.TextTop : dy = -Height
            End Select
            If HorizontalMode = TextHorizontalMode.TextMid Then dy = -Height / 2
            Dim c = Math.Cos(Rotation), s = Math.Sin(Rotation)
            Position = New Point3d(AlignmentPoint.X + dx * c - dy * s, AlignmentPoint.Y + dx * s + dy * c, AlignmentPoint.Z)
        End Sub
    End Class
End Namespace
