''' <summary>
''' SceneRenderer.Guests. The module creates one instance, but no code reads it or calls any member
''' on it (the inn's guests live in Hotel as ResourceState records), so it declares no members.
''' </summary>
Public Class GuestCollection
End Class
