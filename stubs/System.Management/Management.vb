' Stand-in for the WMI classes of the framework's System.Management, whose queries throw
' NotImplementedException under Mono. Only the members the suite calls (StartingCommunicator and
' ApplicationRecoverer GetOsInformation, UTL3IG01 Utils.writeOS and writeProcs) are here; the
' instances are read from this machine by MachineInfo.
Imports System.Collections.ObjectModel

''' <summary>A WMI class by name, e.g. "Win32_OperatingSystem".</summary>
Public Class ManagementClass
    Implements IDisposable

    Private ReadOnly className As String

    Public Sub New(ByVal path As String)
        className = path
    End Sub

    ''' <summary>Binds to the class: throws for a class this machine does not answer.</summary>
    Public Sub [Get]()
        MachineInfo.CheckClass(className)
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Return New ManagementObjectCollection(MachineInfo.GetInstances(className))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObjectCollection
    Implements ICollection

    Private ReadOnly items As ManagementObject()

    Friend Sub New(ByVal items As ManagementObject())
        Me.items = items
    End Sub

    Public ReadOnly Property Count As Integer Implements ICollection.Count
        Get
            Return items.Length
        End Get
    End Property

    Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
        Get
            Return items
        End Get
    End Property

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        items.CopyTo(array, index)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function
End Class

''' <summary>One instance: its properties in order, readable by name.</summary>
Public Class ManagementObject

    Private ReadOnly className As String
    Private ReadOnly keyName As String
    Private ReadOnly props As New List(Of PropertyData)

    Friend Sub New(ByVal className As String, ByVal keyName As String, ByVal ParamArray nameValues As Object())
        Me.className = className
        Me.keyName = keyName
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            props.Add(New PropertyData(CStr(nameValues(i)), nameValues(i + 1)))
        Next
    End Sub

    ''' <summary>The value of a property; an unknown name throws, as WMI does.</summary>
    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Return props.First(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase)).Value
        End Get
    End Property

    Public ReadOnly Property Properties As ReadOnlyCollection(Of PropertyData)
        Get
            Return props.AsReadOnly()
        End Get
    End Property

    ''' <summary>Win32_Process.GetOwner: fills args(0) with the user and args(1) with the domain.</summary>
    Public Function InvokeMethod(ByVal methodName As String, ByVal args As Object()) As Object
        If className = "Win32_Process" AndAlso methodName = "GetOwner" Then
            Return MachineInfo.GetOwner(CInt(Item("ProcessId")), args)
        End If
        Throw New NotSupportedException(className & "." & methodName)
    End Function

    ''' <summary>The object path, e.g. \\host\root\cimv2:Win32_Process.Handle="1".</summary>
    Public Overrides Function ToString() As String
        Return String.Format("\\{0}\root\cimv2:{1}.{2}=""{3}""", Environment.MachineName, className, keyName, Item(keyName))
    End Function
End Class

Public Class PropertyData

    Friend Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Value As Object

    Public ReadOnly Property IsArray As Boolean
        Get
            Return TypeOf Value Is Array
        End Get
    End Property
End Class
