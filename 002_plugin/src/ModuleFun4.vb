''' <summary>
''' Declares the managed entry points into the native MathLib library, covering stock records, time
''' models, piecewise polynomials, probability distributions, a distribution manager with kernel
''' density functions, and line smoothing, together with the enums and delegate types that these
''' calls and other code use. Native objects appear here only as IntPtr handles: a create, init or
''' lookup call returns one, and later calls take it as their first argument. The module keeps no
''' state of its own. Arrays cross as a ByRef reference to their first element plus a separate
''' count, and strings cross as raw pointers.
''' </summary>
Public Module ModuleFun4
#Region "Data Structure"
#Disable Warning IDE1006 ' 命名样式
    ''' <summary>
    ''' Kernel choices are passed by value to pdfManger_createKDEFun as a single byte, so the
    ''' numbers, not the names, are what the native side sees. Changing a value here changes which
    ''' kernel gets built.
    ''' </summary>
    Public Enum KDEType_E As Byte
        Auto_E = 0      '自动
        Gauss_E = 1     '高斯核
        Cosine_E = 2    '余弦函数
        Logic_E = 3     '逻辑函数
        Parabola_E = 4  '抛物线
        Triangle_E = 5  '三角核函数
        ''' <summary>
        ''' The kernel values run 0 to 7 apart from this one at 100, so code must not assume the
        ''' members are contiguous or treat the highest value as the count.
        ''' </summary>
        Epanechnikov_E = 100    '伊番科夫宁科核密度函数
        RaisedCosine = 6    '升余弦核
        Rectangular = 7     '矩形(均匀)核
        ''' <summary>
        ''' Gaussian and Epanechnikov are aliases sharing values 1 and 100, so Enum.ToString or
        ''' Enum.GetName on those values may give either name. Compare by value, not by the text.
        ''' </summary>
        Gaussian = Gauss_E
        Epanechnikov = Epanechnikov_E
    End Enum

    ''' <summary>
    ''' Exchange codes are read back as a byte from stock_getStockType and sent as a byte to
    ''' stock_getStock, so these numbers must match the ones MathLib uses.
    ''' </summary>
    Public Enum StockType_E As Byte
        ShangHai_E = 0      '沪市
        ShengZheng_E = 1    '深市
        BeiZheng_E = 2      '北证
        ''' <summary>
        ''' At 255 this sits at the top of the Byte range, well clear of the valid codes 0 to 2.
        ''' </summary>
        Nothing_E = 255     'error
    End Enum

    ''' <summary>
    ''' Selects which series stock_getData copies out. Members 0 to 8 follow the same order as the
    ''' nine price and market parameters of stock_setData, maxPrice through circulatingMarketValue.
    ''' </summary>
    Public Enum StockParamType_E As Byte
        MaxPrice_E = 0      '最高价
        MinPrice_E = 1      '最低价
        OpenPrice_E = 2     '开盘价
        ClosePrice_E = 3    '收盘价
        PctCHG_E = 4        '涨跌幅
        PeTTM_E = 5         '动态市盈率
        TurnoverRate_E = 6  '换手率
        TotalMarketValue_E = 7      '总市值
        CirculatingMarketValue_E = 8    '流通市值
        ''' <summary>
        ''' Time_E is set apart at 255 rather than following 8, and stock_setData has no matching
        ''' value parameter, because dates go in as separate year, month and day arguments.
        ''' </summary>
        Time_E = 255    '时间
    End Enum

    ''' <summary>
    ''' pdfManger_optimizer takes these as a ByRef element plus a count, so an array of them crosses
    ''' as consecutive single bytes. The Byte base type sets that one-byte stride.
    ''' </summary>
    Public Enum RandSolverType_E As Byte
        Auto_E = 0  '程序自动分配
        LG_E = 1    '拉格朗日方法(有向搜索)
        LG2_E = 2   '拉格朗日方法(无向搜索)
        GTO_E = 3   '谷堆优化算法
        RUN_E = 4   '统计学优化算法
        SC_E = 5    '正余弦优化算法(禁忌搜索)
        SC2_E = 6   '正余弦优化算法
        SWO1_E = 7  '自适应天鹅优化算法
        SWO2_E = 8  '自适应天鹅优化算法2
        ISWO_E = 9  '改进天鹅优化算法
        INS = 10
    End Enum

#Enable Warning IDE1006 ' 命名样式
#End Region

#Region "Stock"

    ''' <summary>
    ''' Every declaration below follows this pattern: DllImport binds the empty body to the named
    ''' export in MathLib.dll with the StdCall convention, so the body never runs. The library loads
    ''' on the first call. A missing file therefore raises DllNotFoundException, and a missing
    ''' export raises EntryPointNotFoundException, at that call and not at startup.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_sort", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_sort(stock As IntPtr)
    End Sub

    ''' <summary>
    ''' The marshaler neither allocates nor frees memory behind a raw IntPtr. The caller must build
    ''' the name buffer, for example with Marshal.StringToHGlobalAnsi, and decide its lifetime, and
    ''' the signature does not fix the character encoding.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_setName", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_setName(stock As IntPtr, name As IntPtr)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_clearAttributeType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_clearAttributeType(stock As IntPtr)
    End Sub

    ''' <summary>
    ''' The attribute type is a plain Integer rather than StockParamType_E. Codes go over unchecked,
    ''' and stock_getAllAttributeType and stock_getAttributeTypeStr work on the same Integer form.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_addAttributeType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_addAttributeType(stock As IntPtr, tp As Integer)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_deleteAttributeType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_deleteAttributeType(stock As IntPtr, tp As Integer)
    End Sub

    ''' <summary>
    ''' A Boolean return with no MarshalAs is read as a four-byte Win32 BOOL, where any nonzero
    ''' value becomes True. The date goes in as three separate integers.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_dateIsExist", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_dateIsExist(stock As IntPtr, year As Integer, month As Integer, day As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The result is a raw pointer. It must be turned into a String with a Marshal.PtrToString
    ''' method that matches the native encoding, and a zero pointer should be checked before
    ''' converting.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getStockName", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getStockName(stock As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getStockCode", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getStockCode(stock As IntPtr) As UInteger
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getStockType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getStockType(stock As IntPtr) As StockType_E
    End Function

    ''' <summary>
    ''' Removes a run of records between two indices and reports success as a four-byte BOOL. The
    ''' indices are the same ones stock_getTimeRange writes into outIndex.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_deleteData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_deleteData(stock As IntPtr, startIndex As Integer, endIndex As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Each call carries one day's values. The nine Double parameters follow the order of
    ''' StockParamType_E members 0 to 8, so swapping two arguments silently stores values in the
    ''' wrong series.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_setData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_setData(stock As IntPtr, year As Integer, month As Integer, day As Integer, maxPrice As Double, minPrice As Double, openPrice As Double, closePrice As Double, pctCHG As Double, peTTM As Double, turnoverRate As Double, totalMarketValue As Double, circulatingMarketValue As Double)
    End Sub

    ''' <summary>
    ''' outIndex is passed by reference, so the native routine writes into the caller's Integer
    ''' variable, or into the array behind it if an element is passed. The Boolean result reports
    ''' whether it did.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getTimeRange", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getTimeRange(stock As IntPtr, startYear As Integer, startMonth As Integer, startDay As Integer, endYear As Integer, endMonth As Integer, endDay As Integer, ByRef outIndex As Integer) As Boolean
    End Function

    ''' <summary>
    ''' data is the first element of a caller-owned Double array that the native routine fills. The
    ''' array must be large enough for the span between startIndex and endIndex, since only the
    ''' address crosses over.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub stock_getData(stock As IntPtr, [type] As StockParamType_E, startIndex As Integer, endIndex As Integer, ByRef data As Double)
    End Sub

    ''' <summary>
    ''' stocks is the first slot of a ULong array of stock handles, and stockNum tells the native
    ''' side how many there are. Each 64-bit slot holds one pointer, and f is a raw unmanaged
    ''' pointer prepared by the caller.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_saveStock", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_saveStock(ByRef stocks As ULong, stockNum As Integer, f As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' outStockPtrs receives handles into 64-bit slots starting at the element passed. The Integer
    ''' result is how the caller learns what came back, because an array's length does not cross the
    ''' boundary.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_loadStock", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_loadStock(f As IntPtr, ByRef outStockPtrs As ULong) As Integer
    End Function

    ''' <summary>
    ''' Looks a stock up by exchange byte and numeric code and returns its handle, which the stock_
    ''' functions above take as their first argument. Check for a zero pointer before use.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getStock", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getStock([type] As StockType_E, code As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' num travels with the output buffer because the native side sees only the address of
    ''' outStocks, not the array's length.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getAllStocks", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getAllStocks(num As Integer, ByRef outStocks As ULong) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_tryToGetStock", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_tryToGetStock(code As UInteger, name As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Takes no handle, so it reports on the library's whole stock collection rather than on any
    ''' single record.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getAllStockSize", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getAllStockSize() As Integer
    End Function

    ''' <summary>
    ''' name is an unmanaged string pointer, as in stock_setName, and outStocks is a ULong buffer
    ''' filled in the same way as stock_getAllStocks.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_searchStockByName", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_searchStockByName(name As IntPtr, ByRef outStocks As ULong) As Integer
    End Function

    ''' <summary>
    ''' outType is the first element of an Integer buffer with capacity n. The returned Integer is
    ''' read separately from what was written into the buffer.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getAllAttributeType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getAllAttributeType(ByRef outType As Integer, n As Integer) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_searchStockByCode", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_searchStockByCode(code As UInteger, ByRef outStocks As ULong) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="stock_getAttributeTypeStr", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function stock_getAttributeTypeStr(tp As Integer) As IntPtr
    End Function

#End Region

#Region "tmodel"

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_create", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_create() As IntPtr
    End Function

    ''' <summary>
    ''' The delegate is marshaled as a function pointer. If MathLib keeps that pointer for a later
    ''' tmodel_compute, the caller must hold a reference to the delegate so the garbage collector
    ''' does not reclaim it while native code can still call it.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setFun", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_setFun(model As IntPtr, f As ModuleFun2.DoneFunPtr)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_compute", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_compute(model As IntPtr, n As Integer)
    End Sub

    ''' <summary>
    ''' The buffer carries no shape, so rowNum and colNum are the only size information the native
    ''' model receives for the observed values.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setObservedValue", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_setObservedValue(model As IntPtr, ByRef data As Double, rowNum As Integer, colNum As Integer)
    End Sub

    ''' <summary>
    ''' Single predicted cells are addressed by row and column, matching the dimensions given to
    ''' tmodel_setDim. The Boolean result reports whether the write was accepted.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setPredictedValue", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_setPredictedValue(model As IntPtr, row As Integer, col As Integer, v As Double) As Boolean
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_getPredictedValue", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_getPredictedValue(model As IntPtr, row As Integer, col As Integer) As Double
    End Function

    ''' <summary>
    ''' Derivative cells add a third index, varIndex. setDiff overwrites a cell, addDiff accumulates
    ''' into it, and tmodel_setDiffZero resets all of them, so accumulation starts from whatever the
    ''' last reset left.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setDiff", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_setDiff(model As IntPtr, row As Integer, col As Integer, varIndex As Integer, v As Double) As Boolean
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_addDiff", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_addDiff(model As IntPtr, row As Integer, col As Integer, varIndex As Integer, v As Double) As Boolean
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_getDiff", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_getDiff(model As IntPtr, row As Integer, col As Integer, varIndex As Integer) As Double
    End Function

    ''' <summary>
    ''' needDiff is a Byte rather than a Boolean, so it crosses as one byte, where 0 means off.
    ''' Unlike a Boolean argument, it is not widened to a four-byte BOOL.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setDim", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_setDim(model As IntPtr, rowNum As Integer, colNum As Integer, varNum As Integer, needDiff As Byte) As Boolean
    End Function

    ''' <summary>
    ''' Both counts come back through ByRef Integers that the native routine writes, so the caller
    ''' passes variables, not values.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_getOptimizerDim", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_getOptimizerDim(model As IntPtr, ByRef errorNum As Integer, ByRef varNum As Integer)
    End Sub

    ''' <summary>
    ''' er and diff are output variables written by the native routine, letting one call return two
    ''' Doubles.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_getDiffInfo", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_getDiffInfo(model As IntPtr, ByRef er As Double, ByRef diff As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_setDiffZero", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub tmodel_setDiffZero(model As IntPtr)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="tmodel_calcError", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function tmodel_calcError(model As IntPtr) As Double
    End Function

#End Region

#Region "piecePoly"

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_create", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_create() As IntPtr
    End Function

    ''' <summary>
    ''' x and y are two separate caller arrays of at least n elements each, passed as their first
    ''' elements.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_setOptData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub piecePoly_setOptData(poly As IntPtr, ByRef x As Double, ByRef y As Double, n As Integer)
    End Sub

    ''' <summary>
    ''' b points to a Double buffer whose size is given by bSize. The status comes back as a raw
    ''' Byte, not as a BOOL.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_init", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_init(poly As IntPtr, expN As Integer, bSize As Integer, diffN As Integer, ByRef b As Double) As Byte
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_setOptB", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub piecePoly_setOptB(poly As IntPtr, ByRef b As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_runOptSolver", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_runOptSolver(poly As IntPtr) As Double
    End Function

    ''' <summary>
    ''' Despite the out prefix, outA and outB are read by this call, together with row and col
    ''' passed by value. In piecePoly_getParams the same four arguments are all ByRef, so the
    ''' dimensions come back too.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_setParams", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub piecePoly_setParams(poly As IntPtr, ByRef outA As Double, ByRef outB As Double, row As Integer, col As Integer)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_getParams", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_getParams(poly As IntPtr, ByRef outA As Double, ByRef outB As Double, ByRef row As Integer, ByRef col As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Evaluates at n points, reading x and writing y. Both buffers must hold n Doubles.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_calcY", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_calcY(poly As IntPtr, ByRef x As Double, ByRef y As Double, n As Integer) As Boolean
    End Function

    ''' <summary>
    ''' diffN is passed alongside n and selects the derivative taken. dy is an output buffer of n
    ''' Doubles.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_diffX", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_diffX(poly As IntPtr, ByRef x As Double, ByRef dy As Double, n As Integer, diffN As Integer) As Boolean
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_getResult", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_getResult(poly As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Returns an inner handle chosen by row and col, while piecePoly_getResult returns one without
    ''' indices. Both come back as plain IntPtr values that need a zero check.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_getModel", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_getModel(poly As IntPtr, row As Integer, col As Integer) As IntPtr
    End Function


    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_getOptParam", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_getOptParam(poly As IntPtr, ByRef rangeX As Double) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_clearFixed", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub piecePoly_clearFixed(poly As IntPtr)
    End Sub

    ''' <summary>
    ''' Fixed points are identified by the triple n, x, y. Removal takes the same triple and reports
    ''' through a BOOL whether it matched one.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_addFixed", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub piecePoly_addFixed(poly As IntPtr, n As Integer, x As Double, y As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="piecePoly_deleteFixed", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function piecePoly_deleteFixed(poly As IntPtr, n As Integer, x As Double, y As Double) As Boolean
    End Function

#End Region

#Region "pdf"

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getAllPDFFun", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getAllPDFFun(ByRef outType As Integer, n As Integer) As Integer
    End Function

    ''' <summary>
    ''' A distribution is built either from an Integer type code or from an unmanaged name pointer.
    ''' The codes are the ones pdf_getAllPDFFun writes into its outType buffer.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_initPDFFun", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_initPDFFun(pdfType As Integer) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_initPDFFunByName", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_initPDFFunByName(name As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getType", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getType(pdf As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' pdf_clone returns a separate handle, so changing parameters through it leaves the source
    ''' handle's own setting in place.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_clone", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_clone(pdf As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getName", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getName(pdf As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getLatexExpress", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getLatexExpress(pdf As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The parameter buffer is paired with its capacity n. Reading returns an Integer, while
    ''' writing returns a status Byte.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getParam", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getParam(pdf As IntPtr, ByRef params As Double, n As Integer) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_setParam", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_setParam(pdf As IntPtr, ByRef params As Double, n As Integer) As Byte
    End Function

    ''' <summary>
    ''' Evaluates the density or the cumulative probability at n points from x into y. Neither call
    ''' returns a status, so bad counts go unreported.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_calcPDF", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdf_calcPDF(pdf As IntPtr, ByRef x As Double, ByRef y As Double, n As Integer)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_calcCDF", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdf_calcCDF(pdf As IntPtr, ByRef x As Double, ByRef y As Double, n As Integer)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdf_getError", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdf_getError(pdf As IntPtr) As Double
    End Function

#End Region

#Region "PDFManger"

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_create", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_create() As IntPtr
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_setData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_setData(manger As IntPtr, ByRef data As Double, n As Integer)
    End Sub

    ''' <summary>
    ''' setXYData takes a single buffer plus rowNum and returns a status Byte, whereas setData takes
    ''' a flat buffer of n values and returns nothing.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_setXYData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_setXYData(manger As IntPtr, ByRef data As Double, rowNum As Integer) As Byte
    End Function

    ''' <summary>
    ''' These getters pass a buffer with no length, so the caller must size it beforehand. The
    ''' Integer from pdfManger_getDataSize is the only size query available for that.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getSrcData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_getSrcData(manger As IntPtr, ByRef data As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getCDFData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_getCDFData(manger As IntPtr, ByRef data As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getPDFData", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_getPDFData(manger As IntPtr, ByRef data As Double)
    End Sub

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getProcess", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_getProcess(manger As IntPtr) As Integer
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getDataSize", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_getDataSize(manger As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Run state comes back as a raw Byte, and pdfManger_stop and pdfManger_getProcess take the
    ''' same handle. This lets a caller poll and cancel through one manager.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_isRun", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_isRun(manger As IntPtr) As Byte
    End Function

    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_stop", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_stop(manger As IntPtr)
    End Sub

    ''' <summary>
    ''' outPtr receives 64-bit handle slots and outEr receives Doubles, each starting at the element
    ''' the caller passes.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_getSortPDF", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_getSortPDF(manger As IntPtr, ByRef outPtr As ULong, ByRef outEr As Double)
    End Sub

    ''' <summary>
    ''' allPDF is a ULong array of distribution handles counted by pdfNum. solverType is a byte
    ''' array of RandSolverType_E counted by solverTypeNum. The remaining arguments go by value.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_optimizer", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_optimizer(manger As IntPtr, ByRef allPDF As ULong, pdfNum As Integer, ByRef solverType As RandSolverType_E, solverTypeNum As Integer, nbirdNum As Integer, iterNum As Integer, threadNum As Integer, limitError As Double)
    End Sub

#End Region

#Region "KDE"
    '创建函数
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_createKDEFun", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_createKDEFun(tp As KDEType_E) As IntPtr
    End Function

    '计算概率密度
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDECalcPDF", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_KDECalcPDF(kde As IntPtr, ByRef x As Double, ByRef outPDF As Double, n As Integer)
    End Sub

    '计算概率
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDECalcCDF", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_KDECalcCDF(kde As IntPtr, ByRef x As Double, ByRef outCDF As Double, n As Integer)
    End Sub

    '计算概率密度误差
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDECalcPDFSumError", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_KDECalcPDFSumError(kde As IntPtr, ByRef x As Double, ByRef pdf As Double, n As Integer) As Double
    End Function

    '计算概率误差
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDECalcCDFSumError", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_KDECalcCDFSumError(kde As IntPtr, ByRef x As Double, ByRef cdf As Double, n As Integer) As Double
    End Function

    '设置直接带宽
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDESetWidth", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_KDESetWidth(kde As IntPtr, w As Double)
    End Sub

    '设置带宽系数
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDESetWidthByR", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_KDESetWidthByR(kde As IntPtr, r As Double)
    End Sub

    '设置参数
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDESetParam", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Sub pdfManger_KDESetParam(kde As IntPtr, ByRef param As Double)
    End Sub

    '获取参数的个数
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDEGetParamSize", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_KDEGetParamSize(kde As IntPtr) As Integer
    End Function

    '获取函数的表达式
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="pdfManger_KDEGetFunExpress", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function pdfManger_KDEGetFunExpress(kde As IntPtr) As IntPtr
    End Function

#End Region

#Region "SmoothLine"
    ''' <summary>
    ''' data holds len entries passed by first element. varDim and dist are scalars that shape the
    ''' smoothing, and the result is a handle for api_SmoothLine_GetRes.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="api_SmoothLine_Create", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function api_SmoothLine_Create(ByRef data As Double, len As Integer, varDim As Integer, dist As Double) As IntPtr
    End Function

    ''' <summary>
    ''' Copies results into a caller buffer whose capacity is len and returns an Integer. That
    ''' return is what a caller reads, since the managed array's length never reaches native code.
    ''' </summary>
    <Runtime.InteropServices.DllImport(".\Calculator\MathLib.dll", EntryPoint:="api_SmoothLine_GetRes", CallingConvention:=Runtime.InteropServices.CallingConvention.StdCall)>
    Public Function api_SmoothLine_GetRes(obj As IntPtr, ByRef data As Double, len As Integer) As Integer
    End Function
#End Region

End Module
''' <summary>
''' As a structure, assigning a PeopleInfo copies ID and the String reference. Changing a copy's
''' fields leaves the original's fields unchanged.
''' </summary>
Public Structure PeopleInfo
    Public ID As Integer
    Public Relationship As String
End Structure

''' <summary>
''' Values run 0 to 17 with no gaps, plus 255. A loop over the valid range must therefore stop at 17
''' and not at the Byte maximum.
''' </summary>
Public Enum SolverType_E As Byte
    DogLeg_E = 0
    LM_E = 1
    RAdam_E = 2
    Adam_E = 3
    AdaMax_E = 4
    AMSGrad_E = 5
    Adadelta_E = 6
    NAdam2_E = 7
    SGD_E = 8
    AdaMod_E = 9
    NosAdam_E = 10
    AdaBound_E = 11
    AMSBound_E = 12
    AdaBelief_E = 13
    NAdam_E = 14
    AdamW_E = 15
    Lion_E = 16
    AdEMAMix_E = 17
    ''' <summary>
    ''' 255 sits at the top of the Byte range, far from the contiguous solver codes.
    ''' </summary>
    Nothing_E = 255
End Enum

''' <summary>
''' Passes a step count and the model object to the handler.
''' </summary>
Public Delegate Sub TimeModelPtr(n As Integer, obj As ClassTimeModel)
''' <summary>
''' fun and v are ByRef, so an implementation can replace the caller's delegate or array itself, not
''' just change the array's contents. i selects which element of v the derivative is taken against.
''' </summary>
Public Delegate Function Type_Diff(ByRef fun As Func(Of Double(), Double), ByRef v As Double(), i As Integer) As Double
''' <summary>
''' Integrates fun between down and up, with i choosing which element of var varies. The
''' two-argument variant below works on a one-variable function instead.
''' </summary>
Public Delegate Function Type_Integral(fun As Func(Of Double(), Double), down As Double, up As Double, ByRef var As Double(), i As Integer) As Double
Public Delegate Function Type_Integral2(fun As Func(Of Double, Double), down As Double, up As Double) As Double
''' <summary>
''' y0, x and y are ByRef, so the integrator can hand back newly sized arrays for the sampled points
''' and the two-dimensional solution.
''' </summary>
Public Delegate Sub Type_ODE(fun As ModuleFun2.ODEFunPtr2, x0 As Double, ByRef y0 As Double(), ByRef x As Double(), ByRef y As Double(,))
''' <summary>
''' The Jacobian and residual callbacks share one shape, with variables, data and a free-form other
''' object. The output array, jacob or f, is ByRef so the callee may allocate it.
''' </summary>
Public Delegate Sub Type_Optimizer_Diff(ByRef var As Double(), ByRef data As Double(), ByRef other As Object, ByRef jacob As Double(,))
Public Delegate Sub Type_Optimizer_Fun(ByRef var As Double(), ByRef data As Double(), ByRef other As Object, ByRef f As Double())
Public Delegate Sub Type_Optimizer_NormVar(ByRef x As Double(), ByRef data As Double(,), ByRef other As Object)
''' <summary>
''' All three Doubles are ByRef, so an implementation can write results back into any of them.
''' </summary>
Public Delegate Sub Type_Optimizer_Target(ByRef a As Double, ByRef r As Double, ByRef da As Double)
''' <summary>
''' Receives the current point, the step, per-variable bounds, an integer mask as bytes and the
''' shared Random, and writes the candidate point into x1.
''' </summary>
Public Delegate Sub Type_Optimizer_UpdateDx(ByRef x As Double(), ByRef dx As Double(), ByRef max As Double(), ByRef min As Double(), ByRef int As Byte(), ByRef rand As Random, ByRef x1 As Double())
''' <summary>
''' fun is a name-keyed dictionary of objects, passed ByRef so the callee may swap in a new
''' dictionary.
''' </summary>
Public Delegate Sub Type_RunStart(ByRef data As Double(), ByRef other As Object, ByRef fun As Dictionary(Of String, Object))
Public Delegate Sub Type_Sub()
Public Delegate Sub Type_TwoVar(x As Double, y As Double)
''' <summary>
''' Maps one Double to one Double.
''' </summary>
Public Delegate Function Type_oneVar(x As Double) As Double
