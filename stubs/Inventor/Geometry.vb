' Stand-in for the CAD host's API (namespace Inventor), for AssemblyTools only: not a CAD system.
' Transient geometry, work planes and views. A renderer is not rebuilt: views draw nothing.
Imports System.Globalization

Public Class TransientGeometry
    Public Function CreateMatrix() As Matrix
        Return New Matrix
    End Function

    Public Function CreateVector(ByVal XCoord As Double, ByVal YCoord As Double, ByVal ZCoord As Double) As Vector
        Return New Vector(XCoord, YCoord, ZCoord)
    End Function
End Class

Public Class Vector
    Public ReadOnly Property X As Double
    Public ReadOnly Property Y As Double
    Public ReadOnly Property Z As Double

    Friend Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Me.X = X
        Me.Y = Y
        Me.Z = Z
    End Sub
End Class

Public Class Point
    Inherits Vector

    Friend Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        MyBase.New(X, Y, Z)
    End Sub
End Class

Public Class Point2d
End Class

' A 4x4 transformation, identity when new; column 4 holds the translation.
Public Class Matrix
    Private m_Cells(,) As Double = {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}}

    Public Sub SetTranslation(ByVal Translation As Vector)
        m_Cells(0, 3) = Translation.X
        m_Cells(1, 3) = Translation.Y
        m_Cells(2, 3) = Translation.Z
    End Sub

    ' A rotation by Angle (radians) about the unit Axis through Center.
    Public Sub SetToRotation(ByVal Angle As Double, ByVal Axis As Vector, ByVal Center As Point)
        Dim K() As Double = {Axis.X, Axis.Y, Axis.Z}
        Dim C() As Double = {Center.X, Center.Y, Center.Z}
        Dim Cos As Double = Math.Cos(Angle), Sin As Double = Math.Sin(Angle)
        For Row As Integer = 0 To 2
            For Col As Integer = 0 To 2
                ' Rodrigues: cos I + sin [K]x + (1 - cos) K Kt, [K]x being K's cross-product matrix.
                Dim Cross As Double = 0
                If Row <> Col Then Cross = K(3 - Row - Col) * If((Col - Row + 3) Mod 3 = 1, -1, 1)
                m_Cells(Row, Col) = If(Row = Col, Cos, 0) + Sin * Cross + (1 - Cos) * K(Row) * K(Col)
            Next
        Next
        For Row As Integer = 0 To 2
            m_Cells(Row, 3) = C(Row) - m_Cells(Row, 0) * C(0) - m_Cells(Row, 1) * C(1) - m_Cells(Row, 2) * C(2)
            m_Cells(3, Row) = 0
        Next
        m_Cells(3, 3) = 1
    End Sub

    ' This matrix becomes Matrix times this one: this transformation, then Matrix.
    Public Sub TransformBy(ByVal Matrix As Matrix)
        Dim Product(3, 3) As Double
        For Row As Integer = 0 To 3
            For Col As Integer = 0 To 3
                For K As Integer = 0 To 3
                    Product(Row, Col) += Matrix.m_Cells(Row, K) * m_Cells(K, Col)
                Next
            Next
        Next
        m_Cells = Product
    End Sub

    Friend Function Copy() As Matrix
        Return New Matrix With {.m_Cells = CType(m_Cells.Clone(), Double(,))}
    End Function

    Friend Function Origin() As Point
        Return New Point(m_Cells(0, 3), m_Cells(1, 3), m_Cells(2, 3))
    End Function

    ' The 16 cells row by row, as the document files keep them.
    Public Overrides Function ToString() As String
        Return String.Join(",", m_Cells.Cast(Of Double).Select(Function(Cell) Cell.ToString("R", CultureInfo.InvariantCulture)))
    End Function

    Friend Shared Function Parse(ByVal Text As String) As Matrix
        Parse = New Matrix
        Dim Cells() As String = Text.Split(","c)
        For Index As Integer = 0 To 15
            Parse.m_Cells(Index \ 4, Index Mod 4) = Double.Parse(Cells(Index), CultureInfo.InvariantCulture)
        Next
    End Function
End Class

' Work plane Axis is the axis of its normal: 1 (YZ), 2 (XZ) or 3 (XY).
Public Class WorkPlane
    Friend Axis As Integer
End Class

' A work plane of an occurrence's definition, placed in the assembly that holds the occurrence.
Public Class WorkPlaneProxy
    Public ReadOnly Property NativeObject As WorkPlane
    Public ReadOnly Property ContainingOccurrence As ComponentOccurrence

    Friend Sub New(ByVal Axis As Integer, ByVal ContainingOccurrence As ComponentOccurrence)
        NativeObject = CType(ContainingOccurrence.Definition.WorkPlanes(Axis), WorkPlane)
        Me.ContainingOccurrence = ContainingOccurrence
    End Sub
End Class

Public Class View
    Public ReadOnly Property Camera As New Camera

    Public Sub Update()
    End Sub
End Class

Public Class Camera
    Public Property ViewOrientationType As ViewOrientationTypeEnum

    Public Sub Apply()
    End Sub
End Class
