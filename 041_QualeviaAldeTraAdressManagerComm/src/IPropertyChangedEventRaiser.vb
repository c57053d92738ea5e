''' <summary>
''' Declares one method that takes a property name, for raising a property-changed notification.
''' </summary>
Public Interface IPropertyChangedEventRaiser
    Sub RaisePropertyChangedEvent(ByVal propertyName As String)
End Interface
