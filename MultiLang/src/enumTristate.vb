' Three-state value; Undefined is 0, the default of an unset field.
Option Strict On
Option Explicit On
Option Infer Off

Friend Enum enumTristate

    Undefined
    IsTrue
    IsFalse

End Enum
