' The start: does the host's part for one add-in and no more. It makes the host stand-in on a work
' folder, registers each input as the output file of its own parent icon, loads the add-in
' late-bound as the host does and calls it in the host's order.
Imports System
Imports System.IO
Imports System.Reflection

Module Example

    ''' <summary>
    ''' Printed, with exit code 2, when there are fewer than three arguments or the mode is not one
    ''' of these three.
    ''' </summary>
    Private Const Usage As String =
        "example datahandling <folder> <input.vdt | db:<dsn>,<driver>>..." & vbLf &
        "example rdatahandling <folder> <input.vdt>..." & vbLf &
        "example odbcselect <folder> <settings.vdt>"

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        ' A mode, a work folder and at least one input are needed.
        If args.Length < 3 Then
            Console.WriteLine(Usage)
            Return 2
        End If
        ' The host and its parents are set up before the mode is checked, so an unknown mode still
        ' registers every input before the usage is printed.
        Dim host As New Host.VmsHost(args(1), 1, args(0))
        For i As Integer = 2 To args.Length - 1
            ' parents get keys 2, 3, ... and their file names as captions; db:<dsn>,<driver> is a
            ' database icon with that connection, its DSN as caption
            If args(i).StartsWith("db:") Then
                ' The appended comma makes sure conn(1) exists: "db:mydsn" splits to {"mydsn",
                ' ""}, giving an empty driver, and "db:a,b" to {"a", "b", ""}.
                Dim conn() As String = (args(i).Substring(3) & ",").Split(","c)
                ' The key is the argument's index, so the first input gets 2, the second 3.
                host.addDatabaseParent(CShort(i), conn(0), conn(0), "", "", conn(1))
            Else
                host.addParent(CShort(i), Path.GetFileNameWithoutExtension(args(i)), args(i))
            End If
        Next
        Select Case args(0)
            Case "datahandling"
                Return dataHandling(host, "vmsDataHandling.clsStartVmsDataHandling", False)
            Case "rdatahandling"
                ' Only this mode passes True, so the licence check runs before initSet.
                Return dataHandling(host, "vmsDataHandling.clsStartRDataHandling", True)
            Case "odbcselect"
                Return odbcSelect(host)
        End Select
        Console.WriteLine(Usage)
        Return 2
    End Function

    Private Function newAddin(ByVal assemblyName As String, ByVal className As String) As Object
        ' CreateInstance gives Nothing when the class is not in the assembly, and Assembly.Load
        ' throws when the assembly cannot be found.
        Dim addin As Object = Assembly.Load(assemblyName).CreateInstance(className)
        If addin Is Nothing Then Console.WriteLine(className & " is not in " & assemblyName & ".dll")
        Return addin
    End Function

    Private Function dataHandling(ByVal host As Host.VmsHost, ByVal className As String, ByVal licensed As Boolean) As Integer
        Dim addin As Object = newAddin("vmsDataHandling", className)
        If addin Is Nothing Then Return 1
        If licensed Then
            ' the host passes its licence options and its message window
            Dim msgWindow As Object = host
            Dim rc As Integer = addin.checkLicense("Visual R Platform", msgWindow)
            Console.WriteLine("checkLicense: " & rc)
            ' Any nonzero licence result ends the run with exit code 1 before the add-in is set
            ' up.
            If rc <> 0 Then Return 1
        End If
        ' The calls follow the host's order: initSet, then loadObject, then show. A False from
        ' loadObject stops the run before show.
        addin.initSet(host)
        Dim vmsObj As Object = host
        If Not addin.loadObject(vmsObj) Then
            Console.WriteLine("loadObject: False")
            Return 1
        End If
        Console.WriteLine("show: " & addin.show())
        Return 0
    End Function

    Private Function odbcSelect(ByVal host As Host.VmsHost) As Integer
        Dim addin As Object = newAddin("ODBCSelectTable", "ODBCSelectTable.ODBCSelectTable")
        If addin Is Nothing Then Return 1
        addin.initSet(host)
        Dim vmsObj As Object = host
        If Not addin.loadObject(vmsObj) Then
            Console.WriteLine("loadObject: False")
            Return 1
        End If
        ' The first item of the array names the method, and the rest are its arguments. Its result
        ' must be a String array, or TryCast gives Nothing and the no-tables branch is taken.
        Dim res() As Object = addin.callDotNetDLLMethod(New Object() {"getTableNameList"})
        Dim tables() As String = TryCast(res(0), String())
        If tables Is Nothing OrElse tables.Length = 0 Then
            Console.WriteLine("getTableNameList: no tables")
        Else
            Console.WriteLine("getTableNameList: " & String.Join(", ", tables))
            ' Only the first table is queried. run is still called when there are no tables.
            res = addin.callDotNetDLLMethod(New Object() {"getColInfo", tables(0)})
            Console.WriteLine("getColInfo " & tables(0) & ": names " & text(res(0)) & "; types " & text(res(1)) & "; " & text(res(2)))
            res = addin.callDotNetDLLMethod(New Object() {"getTableRowCount", tables(0)})
            Console.WriteLine("getTableRowCount " & tables(0) & ": " & text(res(0)))
        End If
        Console.WriteLine("run: " & addin.run())
        Return 0
    End Function

    ''' <summary>
    ''' Joins string arrays with ", ", so {"a", "b"} gives "a, b". Nothing gives "" and any other
    ''' value its ToString.
    ''' </summary>
    Private Function text(ByVal value As Object) As String
        If TypeOf value Is String() Then Return String.Join(", ", CType(value, String()))
        Return If(value Is Nothing, "", value.ToString())
    End Function

End Module
