' Stand-in for Accord.NET's k-means (Accord.MachineLearning.KMeans): seeding then Lloyd iterations.
Namespace Accord.MachineLearning

    Public Enum Seeding
        Uniform
        KMeansPlusPlus
        PamBuild
    End Enum

    Public Class KMeans
        Private ReadOnly k As Integer
        Public Property Tolerance As Double = 0.00001
        Public Property UseSeeding As Seeding = Seeding.KMeansPlusPlus

        Public Sub New(k As Integer)
            Me.k = k
        End Sub

        Friend Shared Function Distance(a As Double(), b As Double()) As Double
            Dim d As Double = 0
            For j As Integer = 0 To a.Length - 1
                d += (a(j) - b(j)) * (a(j) - b(j))
            Next
            Return d
        End Function

        Public Function Learn(x As Double()()) As KMeansClusterCollection
            Dim n As Integer = x.Length
            ' The generator is fixed at seed 0, so every call picks the same seeds and gives the
            ' same clusters, unlike Accord, whose random generator is not fixed by default.
            Dim rnd As New Random(0)
            Dim seeds As New List(Of Integer)
            Select Case UseSeeding
                Case Seeding.Uniform
                    Dim order As List(Of Integer) = Enumerable.Range(0, n).OrderBy(Function(i) rnd.Next()).ToList()
                    seeds.AddRange(order.Take(k))
                Case Seeding.KMeansPlusPlus
                    seeds.Add(rnd.Next(n))
                    While seeds.Count < k
                        Dim d As Double() = x.Select(Function(p) seeds.Min(Function(s) Distance(p, x(s)))).ToArray()
                        Dim target As Double = rnd.NextDouble() * d.Sum()
                        Dim pick As Integer = -1
                        For i As Integer = 0 To n - 1
                            If d(i) > 0 Then
                                pick = i
                                target -= d(i)
                                If target <= 0 Then Exit For
                            End If
                        Next
                        If pick < 0 Then pick = Enumerable.Range(0, n).First(Function(i) Not seeds.Contains(i))
                        seeds.Add(pick)
                    End While
                Case Seeding.PamBuild
                    Dim nearest As Double() = Enumerable.Repeat(Double.PositiveInfinity, n).ToArray()
                    While seeds.Count < k
                        Dim best As Integer = -1, bestCost As Double = Double.PositiveInfinity
                        For c As Integer = 0 To n - 1
                            If seeds.Contains(c) Then Continue For
                            Dim cost As Double = 0
                            For i As Integer = 0 To n - 1
                                cost += Math.Min(nearest(i), Distance(x(i), x(c)))
                            Next
                            If cost < bestCost Then best = c : bestCost = cost
                        Next
                        seeds.Add(best)
                        For i As Integer = 0 To n - 1
                            nearest(i) = Math.Min(nearest(i), Distance(x(i), x(best)))
                        Next
                    End While
            End Select

            Dim clusters As New KMeansClusterCollection(seeds.Select(Function(s) CType(x(s).Clone(), Double())).ToArray())
            For iteration As Integer = 1 To 100
                Dim labels As Integer() = clusters.Decide(x)
                Dim shift As Double = 0
                For c As Integer = 0 To k - 1
                    Dim members As Double()() = Enumerable.Range(0, n).Where(Function(i) labels(i) = c).Select(Function(i) x(i)).ToArray()
                    If members.Length = 0 Then Continue For
                    For j As Integer = 0 To x(0).Length - 1
                        Dim mean As Double = members.Average(Function(p) p(j))
                        shift = Math.Max(shift, Math.Abs(mean - clusters.Centroids(c)(j)))
                        clusters.Centroids(c)(j) = mean
                    Next
                Next
                If shift <= Tolerance Then Exit For
            Next
            Return clusters
        End Function
    End Class

    Public Class KMeansClusterCollection
        Public ReadOnly Property Centroids As Double()()

        Friend Sub New(centroids As Double()())
            Me.Centroids = centroids
        End Sub

        Public Function Decide(x As Double()()) As Integer()
            Return x.Select(Function(p) Enumerable.Range(0, Centroids.Length).OrderBy(Function(c) KMeans.Distance(p, Centroids(c))).First()).ToArray()
        End Function
    End Class
End Namespace
