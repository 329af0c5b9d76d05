' Assembly-internal two-value switch between Add (0) and Remove (1).
Namespace Infrastructure
Friend Enum AddRemove
    Add = 0
    Remove = 1
End Enum
End Namespace
