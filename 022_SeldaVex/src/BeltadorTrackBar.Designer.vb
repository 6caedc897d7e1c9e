Partial Class BeltadorTrackBar

End Class
