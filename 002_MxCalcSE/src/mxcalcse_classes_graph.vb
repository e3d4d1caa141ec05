' Class_Graph creates a Class_desinxml when constructed; its shared methods and Class_desinxml
' hold no code.
Imports System.Data.SqlClient

Public Class Class_Graph
    Dim design As Class_desinxml
    Sub New()
        design = New Class_desinxml()
    End Sub
    Public Shared Sub bol_ean()
    End Sub
    Public Shared Sub all_graph()

    End Sub
    Public Shared Sub desiner()
    End Sub
End Class
Public Class Class_desinxml

End Class
