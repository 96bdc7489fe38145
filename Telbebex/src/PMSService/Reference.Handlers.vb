Namespace Global.PMSService

''' <summary>
''' AddItem and UpdateItem completions carry only the error, cancel and user state of
''' AsyncCompletedEventArgs, with no result.
''' </summary>
Public Delegate Sub AddItemCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

Public Delegate Sub UpdateItemCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

''' <summary>
''' Each of the other four operations has its own arguments type, named after the operation.
''' </summary>
Public Delegate Sub GetItemsCompletedEventHandler(ByVal sender As Object, ByVal e As GetItemsCompletedEventArgs)

Public Delegate Sub GetAllItemsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllItemsCompletedEventArgs)

Public Delegate Sub GetItemBarcodesCompletedEventHandler(ByVal sender As Object, ByVal e As GetItemBarcodesCompletedEventArgs)

Public Delegate Sub GetSingleItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetSingleItemCompletedEventArgs)

End Namespace
