' Three-way filter on sharing: shared, not shared, or either.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumShared

    IsShared
    IsNotShared
    DontCare

End Enum
