' Typed list of RatingType objects; it adds nothing to List(Of RatingType).
Imports System.collections.generic
Imports api = WeltaRia.PKLibrary
Imports reg = WeltaRia.Registration
Imports com = WeltaRia.CommonLibrary
Imports [lib] = WeltaRia.ClassLibrary
Public Class RatingTypeCollection
    Inherits List(Of RatingType)


End Class
