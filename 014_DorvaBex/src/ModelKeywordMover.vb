' An empty class marked obsolete as an error, so any reference fails compilation.
Imports QUAVOVEXLogging
Imports DorvaBex.Specification
<Obsolete("This needs refactoring for 1.5 - calls deprecated functionality", True)> _
Public Class ModelKeywordMover
End Class
