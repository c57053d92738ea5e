' Adds no members; everything comes from the inherited cBasePreise.
Imports System.Windows.Forms

Public Class ClassElementKatalog_DB_Preise
    Inherits cBasePreise


End Class
