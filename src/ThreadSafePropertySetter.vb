Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' A class which takes care of setting properties from background threads to Windows Forms controls.
''' </summary>
Public Class ThreadSafePropertySetter

    ''' <summary>
    ''' The signature matches SetObjectProperty so the method can invoke itself on the UI thread.
    ''' </summary>
    Public Delegate Sub SetObjectPropertyDelegate(ByVal ctrl As Object, ByVal propertyName As String, ByVal propertyValue As Object)

    Private _syncInvokeObject As ISynchronizeInvoke
    ''' <summary>
    ''' Creates a new instance using the supplied object as the sync invoke object.
    ''' The class assumes that this object implements ISynchronizeInvoke,
    ''' in a similar way that Windows Forms controls do.
    ''' </summary>
    ''' <param name="syncInvokeObject">The sync invoke object.</param>
    Public Sub New(ByVal syncInvokeObject As ISynchronizeInvoke)
        _syncInvokeObject = syncInvokeObject
    End Sub

    ''' <summary>
    ''' Sets the specified property on the supplied object. If we are not
    ''' on the &quot;UI&quot; thread, this will use the ISynchronizeInvoke
    ''' to marshal this call to a non-background thread.
    ''' </summary>
    ''' <typeparam name="T">The type of the property we're setting.</typeparam>
    ''' <param name="obj">The object to set the property on (such as a Control).</param>
    ''' <param name="propName">Name of the property to set.</param>
    ''' <param name="propValue">Value to set the property to.</param>
    Public Sub SetProperty(Of T)(ByVal obj As Object, ByVal propName As String, ByVal propValue As T)
        SetObjectProperty(obj, propName, propValue)
    End Sub

    Protected Sub SetObjectProperty(ByVal obj As Object, ByVal propertyName As String, ByVal propertyValue As Object)

        'are we on a non-UI thread?
        If _syncInvokeObject.InvokeRequired Then
            'invoke this function on the UI thread
            Dim theDelegate As New SetObjectPropertyDelegate(AddressOf SetObjectProperty)
            ' Invoke is synchronous: the caller waits until the UI thread has set the property.
            _syncInvokeObject.Invoke(theDelegate, New Object() {obj, propertyName, propertyValue})
        Else 'still here? then we are good to set the property
            Dim propInfo As PropertyInfo = obj.GetType().GetProperty(propertyName)
            ' An unknown property name is ignored without error.
            If propInfo Is Nothing Then
                Return
            End If
            If propertyValue Is Nothing Then
                propInfo.SetValue(obj, Nothing, Nothing)
            Else
                ' IsAssignableFrom is exact for value types. A Double property such as Opacity
                ' needs a Double, and an Integer value would be dropped without error.
                If propInfo.PropertyType.IsAssignableFrom(propertyValue.GetType) Then
                    propInfo.SetValue(obj, propertyValue, Nothing)
                End If
            End If
        End If
    End Sub

End Class
