' STAND-IN for MSXML's IXMLDOMElement (COM, not to be had here), as Loan.SaveXML uses it: an
' element of a System.Xml document, with the text setter and appendChild of the MSXML interface.
Option Strict Off
Option Explicit On

Imports System.Xml

Namespace MSXML

    Public Class IXMLDOMElement
        Private ReadOnly mNode As XmlNode

        Private Sub New(ByVal Node As XmlNode)
            mNode = Node
        End Sub

        Public Property text() As String
            Get
                Return mNode.InnerText
            End Get
            Set(ByVal Value As String)
                mNode.InnerText = Value
            End Set
        End Property

        Public Function appendChild(ByVal NewChild As IXMLDOMElement) As IXMLDOMElement
            mNode.AppendChild(NewChild.mNode)
            Return NewChild
        End Function

        Public Shared Widening Operator CType(ByVal Node As XmlNode) As IXMLDOMElement
            Return If(Node Is Nothing, Nothing, New IXMLDOMElement(Node))
        End Operator

        Public Shared Widening Operator CType(ByVal Element As IXMLDOMElement) As XmlNode
            Return If(Element Is Nothing, Nothing, Element.mNode)
        End Operator
    End Class

End Namespace
