''' <summary>
''' Holds program-wide settings as Shared fields, so every caller reads and writes the same values
''' without needing an instance; each one starts at False or 0, iVerID included, until it is
''' assigned.
''' </summary>
Public Class SystemPara
    Public Shared iVerID As Integer '现在用2007版，同以前的不兼容，为了区分，故设置版本的全局变量（2007，2008，7等)
    Public Shared iNetTryID As Integer = 0 '试用标志，“0”为非试用版本，“1”为本地试用版，“2”为服务器试用版
    '试用标志，“0”为非试用版本，“1”为本地试用版，“2”为服务器试用版
    Public Shared bLocalTry As Boolean = False '本地试用版发布过一次公共证书后，将此参数置为True,
    '一台机器上只发布一次公共证书，可以有效的防止本地试用版的反复使用,不过数据库不能是新建的，
    '要拷贝原有数据库直接运行才可以
    '当取消标志一定要在一台机器上取消，然后再发布，否则会给客户造成一定的困扰
    Public Shared bServerTry As Boolean = False
    Public Shared bAsp As Boolean = False  '当不用网络的时候曹会尽快进入工具栏界面，为的是测试速度快一些
    Public Shared bIsTouchScreen As Boolean = False  '是否为触摸屏，触摸屏的情况下，不用输密码直接登陆
    Public Shared iSpecialUserCode As Integer = 0
    Public Shared bNetUse As Boolean = False '是否走网络
End Class
