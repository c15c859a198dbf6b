' Stand-in for AutoCAD's geometry classes (Autodesk.AutoCAD.Geometry), as AutoCAD defines them.
Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>
    ''' Immutable point, vector, scale, coordinate-system and 4 x 4 matrix values, where Matrix3d
    ''' carries the transformations: points take its translation column and vectors do not. Every
    ''' matrix operation reads cells through the Item indexer, which treats a matrix with no cell
    ''' array as the identity, so Identity and a default Matrix3d need no storage. Rotation
    ''' normalises the axis and builds the rotation about the origin. It then moves the centre to
    ''' the origin, rotates, and moves it back; in the product, the rightmost matrix acts first.
    ''' </summary>
    Public Structure Point3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return New Point3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z + m(0, 3),
                               m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z + m(1, 3),
                               m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z + m(2, 3))
        End Function

        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function

        Public Function Add(v As Vector3d) As Point3d
            Return New Point3d(X + v.X, Y + v.Y, Z + v.Z)
        End Function

        Public Function DistanceTo(p As Point3d) As Double
            Return GetVectorTo(p).Length
        End Function

        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function

        Public Overrides Function ToString() As String
            Return "(" & Fmt(X) & "," & Fmt(Y) & "," & Fmt(Z) & ")"
        End Function

        Friend Shared Function Fmt(d As Double) As String
            Return Math.Round(d, 6).ToString("0.######", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function

        Public Function GetAngleTo(v As Vector3d) As Double
            Dim c = DotProduct(v) / (Length * v.Length)
            Return Math.Acos(Math.Max(-1, Math.Min(1, c)))
        End Function

        Public Function DivideBy(d As Double) As Vector3d
            Return New Vector3d(X / d, Y / d, Z / d)
        End Function

        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return New Vector3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z,
                                m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z,
                                m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z)
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Structure CoordinateSystem3d
        Public ReadOnly Origin As Point3d
        Public ReadOnly Xaxis, Yaxis, Zaxis As Vector3d

        Public Sub New(origin As Point3d, xAxis As Vector3d, yAxis As Vector3d)
            Me.Origin = origin : Me.Xaxis = xAxis : Me.Yaxis = yAxis
            Zaxis = New Vector3d(xAxis.Y * yAxis.Z - xAxis.Z * yAxis.Y, xAxis.Z * yAxis.X - xAxis.X * yAxis.Z, xAxis.X * yAxis.Y - xAxis.Y * yAxis.X)
        End Sub
    End Structure

    ''' <summary>A 4 x 4 matrix acting on column vectors; a new Matrix3d is the identity.</summary>
    Public Structure Matrix3d
        Private cells As Double()

        Private Sub New(values As Double())
            cells = values
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If cells Is Nothing Then Return If(row = column, 1.0, 0.0)
                Return cells(row * 4 + column)
            End Get
        End Property

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d()
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d({1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        Public Shared Function Scaling(factor As Double, center As Point3d) As Matrix3d
            Return New Matrix3d({factor, 0, 0, center.X * (1 - factor), 0, factor, 0, center.Y * (1 - factor),
                                 0, 0, factor, center.Z * (1 - factor), 0, 0, 0, 1})
        End Function

        ''' <summary>Rotation by angle (radians, counter-clockwise) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.DivideBy(axis.Length)
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r As New Matrix3d({t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                                   t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                                   t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
                                   0, 0, 0, 1})
            Dim toOrigin = Displacement(center.GetVectorTo(Point3d.Origin))
            Return Displacement(Point3d.Origin.GetVectorTo(center)) * r * toOrigin
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim v(15) As Double
            For r = 0 To 3
                For c = 0 To 3
                    For k = 0 To 3
                        v(r * 4 + c) += a(r, k) * b(k, c)
                    Next
                Next
            Next
            Return New Matrix3d(v)
        End Operator

        ''' <summary>Returns m x this: this transformation followed by m.</summary>
        Public Function PreMultiplyBy(m As Matrix3d) As Matrix3d
            Return m * Me
        End Function

        ''' <summary>The largest scale the matrix applies along its three axes.</summary>
        Public Function GetScale() As Double
            Return Math.Max(Column(0).Length, Math.Max(Column(1).Length, Column(2).Length))
        End Function

        Private Function Column(c As Integer) As Vector3d
            Return New Vector3d(Item(0, c), Item(1, c), Item(2, c))
        End Function

        Public ReadOnly Property CoordinateSystem3d As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(New Point3d(Item(0, 3), Item(1, 3), Item(2, 3)), Column(0), Column(1))
            End Get
        End Property
    End Structure

End Namespace
