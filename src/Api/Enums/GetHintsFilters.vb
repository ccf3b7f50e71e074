' Lists hint filters; friends, not none, is value zero and so the default.
Namespace Api.Enums
    Public Enum GetHintsFilters
        friends
        none
        idols
        publics
        groups
        events
        correspondents
        mutual_friends
    End Enum
End Namespace
