' Finds test methods by reflection, runs each one and prints a PASS or FAIL line per test.
' AreEqual and IsTrue throw AssertFailed. Because the tests are invoked through MethodInfo.Invoke,
' any exception reaches Main wrapped in TargetInvocationException, and Main prints the inner
' exception's message.
Imports System.Reflection

''' <summary>
''' Runs every public Shared Sub whose name starts with "Test" in this assembly's test modules,
''' or only those whose names contain the first argument, and closes with "N passed, N failed".
''' </summary>
Module Runner

    Public Class AssertFailed
        Inherits Exception
        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class

    Public Sub AreEqual(ByVal objExpected As Object, ByVal objActual As Object)
        ' Object.Equals also compares the boxed types, so an Integer 25 does not equal a Decimal
        ' 25.
        If Not Object.Equals(objExpected, objActual) Then Throw New AssertFailed("expected <" & CStr(objExpected) & "> but was <" & CStr(objActual) & ">")
    End Sub

    Public Sub IsTrue(ByVal blnValue As Boolean, ByVal strMessage As String)
        If Not blnValue Then Throw New AssertFailed(strMessage)
    End Sub

    Function Main(ByVal args() As String) As Integer
        Dim intPassed, intFailed As Integer
        For Each objType As Type In Assembly.GetExecutingAssembly().GetTypes()
            For Each objMethod As MethodInfo In objType.GetMethods(BindingFlags.Public Or BindingFlags.Static)
                If Not objMethod.Name.StartsWith("Test") Then Continue For
                ' The filter matches anywhere in Module.Method, so passing a module name selects
                ' all of its tests.
                If args.Length > 0 AndAlso Not (objType.Name & "." & objMethod.Name).Contains(args(0)) Then Continue For
                Try
                    objMethod.Invoke(Nothing, Nothing)
                    intPassed += 1
                    Console.WriteLine("PASS " & objType.Name & "." & objMethod.Name)
                Catch ex As TargetInvocationException
                    intFailed += 1
                    Console.WriteLine("FAIL " & objType.Name & "." & objMethod.Name & ": " & ex.InnerException.Message)
                End Try
            Next
        Next
        Console.WriteLine(intPassed & " passed, " & intFailed & " failed")
        ' The exit code is 0 only when nothing failed and at least one test ran, so a filter that
        ' matches nothing also exits with 1.
        Return If(intFailed = 0 AndAlso intPassed > 0, 0, 1)
    End Function

End Module
