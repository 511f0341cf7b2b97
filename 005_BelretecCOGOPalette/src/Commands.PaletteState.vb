' Shared palette state: the entry page, a traverse-page flag and the MText draw overrule.
Partial Class Commands

    Friend Shared m_DataGridPage As DataGridPage = Nothing
    Friend Shared bTraversePageVisible As Boolean = False
    Public Shared _do As MyDrawOverrule = Nothing

End Class
