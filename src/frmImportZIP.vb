''' <summary>
''' Declares a public class whose body is empty, so it defines no fields, methods or behavior.
''' </summary>
Public Class frmImportZIP

End Class
