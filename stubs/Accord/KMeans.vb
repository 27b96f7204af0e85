Namespace Accord.MachineLearning
    Public Class KMeans
    End Class
End Namespace
