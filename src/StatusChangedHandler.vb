''' <summary>
''' Callback signature that passes a sender and its StatusInfo.
''' </summary>
Public Delegate Sub StatusChangedHandler(sender As Object, status As StatusInfo)
