' Finds test entry points by reflection and runs them one at a time, sending their output through
' a caller-supplied line-display delegate. The constructor scans every class in the executing
' assembly for a public static method named TestProc that takes one parameter, and it records up
' to 31 of them. RunTest then invokes one by index, passing the delegate as its argument. NumTests
' and GetTestName let a caller list the found tests before choosing one to run.
Imports System
Imports System.Math
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Diagnostics

Public Class MainTest
    Public Delegate Sub DisplayLineDelegate(ByVal txt As String)
    Public m_showLine As DisplayLineDelegate

    Public Sub New(ByVal showLineFunc As DisplayLineDelegate)
        m_showLine = Nothing
        m_tests = Nothing
        m_numTests = 0

        m_numTests = 0
        ' VB array bounds are inclusive, so this allocates 33 slots, more than the 31-test cap
        ' uses.
        m_tests = New TestInfo(32) {}

        Dim testType As Type
        For Each testType In Assembly.GetExecutingAssembly().GetTypes()
            If testType.IsClass Then
                Dim methInfo As MethodInfo
                For Each methInfo In testType.GetMethods()
                    ' The name match is case-sensitive and exact. The order of tests follows the
                    ' order reflection returns types and methods.
                    If String.Compare(methInfo.Name, "TestProc", False) = 0 Then
                        Dim paramInfo() As ParameterInfo = methInfo.GetParameters()
                        If (methInfo.IsStatic) AndAlso (methInfo.IsPublic) AndAlso (paramInfo.Length = 1) Then
                            ' Scanning stops entirely at 31 tests, and later matches are never
                            ' seen.
                            If m_numTests = 31 Then
                                m_showLine = showLineFunc
                                Exit Sub
                            End If
                            m_tests(m_numTests) = New TestInfo
                            m_tests(m_numTests).m_methInfo = methInfo
                            m_tests(m_numTests).m_name = testType.Name
                            m_numTests = m_numTests + 1
                        End If
                    End If
                Next methInfo
            End If
        Next testType

        ' Assigned after the scan, as it is at the early exit above.
        m_showLine = showLineFunc
    End Sub

    Public Sub RunTest(ByVal index As Integer)
        Debug.Assert((index >= 0) AndAlso (index < m_numTests))

        ' The begin and end markers bracket each test's output, and the trailing blank line
        ' separates consecutive runs. An exception during the test is reported as a FAILURE line
        ' instead of ending the run.
        m_showLine.Invoke(String.Format("****Begin {0}****", m_tests(index).m_name))
        Try
            Dim args() As Object = {m_showLine}
            m_tests(index).m_methInfo.Invoke(Me, args)
        Catch ex As Exception
            m_showLine.Invoke(String.Format("FAILURE: {0}", ex.Message))
        End Try

        m_showLine.Invoke(String.Format("****End {0}****", m_tests(index).m_name))
        m_showLine.Invoke(String.Empty)
    End Sub

    Public Function GetTestName(ByVal index As Integer) As String
        Debug.Assert((index >= 0) AndAlso (index < m_numTests))

        Return m_tests(index).m_name
    End Function

    Protected m_tests() As TestInfo
    Private m_numTests As Int32

    Protected Class TestInfo
        Public m_name As String = Nothing
        Public m_methInfo As MethodInfo = Nothing
    End Class

    Public ReadOnly Property NumTests() As Integer
        Get
            Return m_numTests
        End Get
    End Property
End Class
