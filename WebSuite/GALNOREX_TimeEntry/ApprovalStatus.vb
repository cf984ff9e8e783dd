' Approval status of a time entry as the TimeEntry table's ApprovalStatus column holds it
' (0 or Null not submitted, 1 submitted; the reviewer sets 2 on approval).
Public Enum ApprovalStatusTimeEntry
    Unsubmited = 0
    Submited = 1
End Enum
Public Enum BQ_APPROVAL_STATUS
    NotSubmitted = 0
    Submitted = 1
End Enum
