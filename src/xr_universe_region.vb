''' <summary>
''' Describes a region by boundary shape, position, radius, length and box sides, together with
''' resources and spline tube points. Size turns these inputs into an axis-aligned bounding box. The
''' box is built on first read and cached, and later reads return it as is.
''' </summary>
Public Class xr_universe_region
    Public Name As String
    Public BoundaryClass As String
    Public Radius As Integer, Linear As Integer
    Public Position As xr_universe_position
    Private mResources As Collection
    Public SplinetubesPoints As Collection
    Public Danger As Boolean = False


    Private mSize As xr_universe_size
    Public ReadOnly Property Size As xr_universe_size
        Get
            If IsNothing(mSize) = False Then Return mSize

            mSize = New xr_universe_size

            Dim initpoint As Boolean = False
            Dim minpos As New xr_universe_position()
            Dim maxpos As New xr_universe_position()

            ' Sphere and cylinder centre the box on Position with sides of twice Radius, so
            ' Position X 10 and Radius 5 give X 5 and Width 10; the cylinder's Linear length runs
            ' along Y. A BoundaryClass matching none of the four names leaves every field at zero.
            If BoundaryClass = "sphere" Then
                With mSize
                    .X = Position.X - Radius
                    .Y = Position.Y - Radius
                    .Z = Position.Z - Radius
                    .Width = Radius * 2
                    .Height = Radius * 2
                    .Length = Radius * 2
                End With
            ElseIf BoundaryClass = "box" Then
                With mSize
                    ' For a box, the integer fields X, Y and Z are the side lengths; dividing with
                    ' / yields a Double, so a side of 5 gives a half-width of 2.5.
                    .X = Position.X - X / 2
                    .Y = Position.Y - Y / 2
                    .Z = Position.Z - Z / 2
                    .Width = X
                    .Height = Y
                    .Length = Z
                End With
            ElseIf BoundaryClass = "cylinder" Then
                With mSize
                    .X = Position.X - Radius
                    .Y = Position.Y - Linear / 2
                    .Z = Position.Z - Radius
                    .Width = Radius * 2
                    .Height = Linear
                    .Length = Radius * 2
                End With
            ElseIf BoundaryClass = "splinetube" Then
                For Each splinepoint As xr_universe_position In SplinetubesPoints
                    With splinepoint
                        ' The first point seeds both corners, so the box covers only the listed
                        ' points; with no points both corners stay at the origin and the box has
                        ' zero size.
                        If initpoint = False Then
                            maxpos.X = .X : minpos.X = .X
                            maxpos.Y = .Y : minpos.Y = .Y
                            maxpos.Z = .Z : minpos.Z = .Z

                            initpoint = True
                        Else
                            With splinepoint
                                If .X > maxpos.X Then maxpos.X = .X
                                If .X < minpos.X Then minpos.X = .X

                                If .Y > maxpos.Y Then maxpos.Y = .Y
                                If .Y < minpos.Y Then minpos.Y = .Y

                                If .Z > maxpos.Z Then maxpos.Z = .Z
                                If .Z < minpos.Z Then minpos.Z = .Z
                            End With
                        End If
                    End With
                Next

                With mSize
                    .X = minpos.X
                    .Y = minpos.Y
                    .Z = minpos.Z
                    .Width = maxpos.X - minpos.X
                    .Height = maxpos.Y - minpos.Y
                    .Length = maxpos.Z - minpos.Z
                End With
            End If

            Return mSize
        End Get
    End Property

    ''' <summary>
    ''' Side lengths read only by the box boundary in Size.
    ''' </summary>
    Public X As Integer, Y As Integer, Z As Integer

    Public Property Resources As Collection
        Get
            Return mResources
        End Get
        Set(value As Collection)
            mResources = value
        End Set
    End Property

    Public Sub New()
        Position = New xr_universe_position()

        mResources = New Collection()
        SplinetubesPoints = New Collection()
    End Sub
End Class

''' <summary>
''' Axis-aligned box: X, Y and Z are the minimum corner, and Width, Height and Length are the
''' extents along X, Y and Z.
''' </summary>
Public Class xr_universe_size
    Public X As Double = 0
    Public Y As Double = 0
    Public Z As Double = 0
    Public Width As Double = 0
    Public Height As Double = 0
    Public Length As Double = 0
End Class
