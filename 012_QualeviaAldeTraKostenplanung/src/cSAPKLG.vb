Imports System.Xml.Serialization

#Region "SAP KLG"
#End Region
