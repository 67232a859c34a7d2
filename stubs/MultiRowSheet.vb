' Stand-in for the third-party ElTabelle MultiRowSheet grid (only what the Designer touches).
Namespace GrapeCity.Win.ElTabelle
    Public Class MultiRowSheet
        Inherits Control
        Implements ComponentModel.ISupportInitialize
        Public Property Data As TemplateData
        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class TemplateData
    End Class
End Namespace
