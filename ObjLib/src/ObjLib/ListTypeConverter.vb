' Offers a fixed list of strings as the only allowed choices for a property, by default the names
' of five enhNoktaTip members.
Imports System.ComponentModel

Namespace ObjLib
Public Class ListTypeConverter
      Inherits TypeConverter
      Dim Teks As New List(Of String)
      Protected Sub SetList(list As List(Of String))
         ' Keeps the passed list itself rather than a copy, so later changes to it appear in the
         ' values offered.
         Teks = list
      End Sub
      Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
         Return True
      End Function
      Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
      ' Returning True limits entry to the listed values instead of also allowing free text.
      Return True
      End Function
   Public Sub New()
    Teks.Add(enhNoktaTip.Normal.ToString)
    Teks.Add(enhNoktaTip.Baslangic.ToString)
         Teks.Add(enhNoktaTip.Bitis.ToString)
         Teks.Add(enhNoktaTip.Kazik.ToString)
         Teks.Add(enhNoktaTip.Some.ToString)

   End Sub
   Private Function Values() As StandardValuesCollection
      Return New StandardValuesCollection(Teks)
      End Function
   Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection

      ' Wraps the current list on each call.
      Return Values()

   End Function
End Class
End Namespace
