' Declares an empty class with no members or behavior.
Imports System.Xml.Serialization
Public Class LZVideoMP600

End Class
