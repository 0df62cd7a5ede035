''' <summary>
''' Signature for handlers of a checkbox header event, taking the sender and its event arguments.
''' </summary>
Public Delegate Sub DataGridViewCheckBoxHeaderEventHander(ByVal sender As Object, ByVal e As DataGridViewCheckBoxHeaderEventArgs)
