Imports Microsoft.Win32

''' <summary>
''' Sets (or, with Nothing, deletes) one registry value for a test and puts the old value back on Dispose.
''' </summary>
Friend Class RegistryValueScope
    Implements IDisposable

    Private ReadOnly hive As RegistryKey
    Private ReadOnly keyName As String
    Private ReadOnly valueName As String
    Private ReadOnly oldValue As Object

    Public Sub New(ByVal hive As RegistryKey, ByVal keyName As String, ByVal valueName As String, ByVal value As Object)
        Me.hive = hive
        Me.keyName = keyName
        Me.valueName = valueName
        Using key As RegistryKey = hive.CreateSubKey(keyName)
            oldValue = key.GetValue(valueName)
        End Using
        Apply(value)
    End Sub

    Private Sub Apply(ByVal value As Object)
        Using key As RegistryKey = hive.CreateSubKey(keyName)
            If value Is Nothing Then
                key.DeleteValue(valueName, False)
            Else
                key.SetValue(valueName, value)
            End If
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Apply(oldValue)
    End Sub

End Class
