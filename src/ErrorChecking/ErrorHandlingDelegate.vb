' Declares a Boolean check callback taking a target and ErrorCheckArgs.
Namespace ErrorChecking
Public Delegate Function ErrorCheckHandler(ByVal target As Object, _
                                            ByVal e As ErrorCheckArgs) As Boolean
End Namespace
