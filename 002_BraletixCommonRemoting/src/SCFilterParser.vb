''' <summary>
''' Lists the successive positions a criteria parser can be in, plus two set-member kinds.
''' </summary>
Friend Enum ValidatorState
  OpeningBracket
  LeftValue
  ComparisonOperator
  RightValue
  SetOpeningBracket
  SetMemberType
  SetMember
  SetClosingBracket
  BetweenRightValue
  ClosingBracket
  LogicOperator
End Enum

Friend Enum SetMemberType
  [String]
  Value
End Enum
