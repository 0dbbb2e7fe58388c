' Declares an empty Friend class named XmlNode inside the Xml namespace.
Namespace Xml
Friend Class XmlNode
End Class
End Namespace
