Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Stand-in for the part of .NET's serial driver that Mono's SerialPort lacks: it never raises
''' DataReceived. This host sits beside STS.exe, runs STS.exe's own entry point and, on a
''' background thread, raises DataReceived on mdData.ComCont (the port the program opened)
''' whenever it is open and has bytes waiting. The tests start the same watcher.
''' </summary>
Public Module SerialHost

    <STAThread>
    Sub Main(args() As String)
        Watch()
        GetType(STS.Form1).Assembly.EntryPoint.Invoke(Nothing, {args})
    End Sub

    Public Sub Watch()
        Dim port As FieldInfo = GetType(STS.Form1).Assembly.GetType("STS.mdData").GetField("ComCont")
        Dim raise As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.Instance Or BindingFlags.NonPublic,
                                                                Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim chars As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.Instance Or BindingFlags.NonPublic,
                                                       Nothing, {SerialData.Chars}, Nothing)
        Dim th As New Thread(Sub()
                                 Do
                                     Try
                                         Dim sp As SerialPort = port.GetValue(Nothing)
                                         If sp.IsOpen AndAlso sp.BytesToRead > 0 Then raise.Invoke(sp, {chars})
                                     Catch
                                     End Try
                                     Thread.Sleep(5)
                                 Loop
                             End Sub) With {.IsBackground = True}
        th.Start()
    End Sub

End Module
