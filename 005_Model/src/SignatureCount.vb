' Declares an empty public class with no fields, properties or methods.
Imports DAL
Public Class SignatureCount

End Class
