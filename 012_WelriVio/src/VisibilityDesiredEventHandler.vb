''' <summary>Raised by the recipe control when its host should hide it (a modal window of its own is open).</summary>
Public Delegate Sub InvisibilityDesiredEventHandler(ByVal sender As Object, ByVal e As EventArgs)

''' <summary>Raised by the recipe control when its host may show it again.</summary>
Public Delegate Sub VisibilityDesiredEventHandler(ByVal sender As Object, ByVal e As EventArgs)
