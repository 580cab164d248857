' Empty concrete block for places that need a clsAdvBlockBase instance.
Namespace View.Block
  <Serializable()> _
Public Class clsAdvBlockDummy
  Inherits clsAdvBlockBase
  'こいつは何も書いていない
End Class
End Namespace
