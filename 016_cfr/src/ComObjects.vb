Option Explicit On
' CreateObject with no COM here: the components that the pages create by ProgId are classes of this
' program, found by full name among the loaded assemblies (Microsoft.VisualBasic's CreateObject
' looks only beside the host's executable).
Friend Module ComObjects
    Public Function CreateObject(ByVal ProgId As String) As Object
        For Each objAssembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim objType As Type = objAssembly.GetType(ProgId)
            If objType IsNot Nothing Then Return Activator.CreateInstance(objType)
        Next
        Return Interaction.CreateObject(ProgId)
    End Function
End Module
