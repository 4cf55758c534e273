using System;

namespace Cydatro.AVLS.GHost.Utility.Common
{
    /// <summary>
    /// 物件包裝類別
    /// </summary>
    public class TObjectUnit
    {
        /// <summary>
        /// Holds the wrapped value as given, along with its TypeCode cached at construction.
        /// </summary>
        private object FBase;
        private TypeCode FType;
        /// <summary>
        /// 建構
        /// </summary>
        public TObjectUnit(object Data)
        {
            FBase = Data;
            // Data must not be null, since GetType(Data) calls Data.GetType().
            FType = GetType(Data);
        }
        public virtual TypeCode GetTypeCode()
        {
            return FType;
        }
        /// <summary>
        /// 取得原始內容
        /// </summary>
        public object Base
        {
            get
            {
                return FBase;
            }
        }
        /// <summary>
        /// 解析型態
        /// </summary>
        private TypeCode GetType(object Data)
        {
            // Maps the runtime type to its TypeCode; types with no specific code give
            // TypeCode.Object.
            return Type.GetTypeCode(Data.GetType());
        }
        /// <summary>
        /// 重寫 Equals方法
        /// </summary>
        /// <param name="obj">比較物件</param>
        /// <returns>比較結果</returns>
        public override bool Equals(object obj)
        {
            String Data1 = "";
            String Data2 = "";
            // Here GetType() is object.GetType(), because the private overload takes an argument.
            // Subclass instances therefore never equal base instances.
            if (obj != null && obj.GetType() == GetType())
            {
                if (((TObjectUnit)obj).FType == FType)
                {
                    // Integer and string codes fill Data1 and Data2; the other primitive value codes
                    // compare with Equals. For any other code both stay "", so two units of, say,
                    // Object compare equal whatever their values.
                    switch (FType)
                    {
                        case TypeCode.UInt16:
                        case TypeCode.Int16:
                        case TypeCode.UInt32:
                        case TypeCode.Int32:
                        case TypeCode.UInt64:
                        case TypeCode.Int64:
                            // Integers compare by their ToString text; a matching FType is already
                            // required, so an Int32 5 never equals an Int64 5.
                            Data1 = Base.ToString();
                            Data2 = ((TObjectUnit)obj).Base.ToString();
                            break;
                        case TypeCode.String:
                            Data1 = (String)Base;
                            Data2 = (String)((TObjectUnit)obj).Base;
                            break;
                        case TypeCode.Boolean:
                        case TypeCode.Char:
                        case TypeCode.SByte:
                        case TypeCode.Byte:
                        case TypeCode.Single:
                        case TypeCode.Double:
                        case TypeCode.Decimal:
                        case TypeCode.DateTime:
                            return Base.Equals(((TObjectUnit)obj).Base);
                    }
                    // CompareTo is culture-sensitive.
                    if (Data1.CompareTo(Data2) == 0)
                        return true;
                    else
                        return false;
                }
            }
            return false;
        }
        /// <summary>
        /// 重寫GetHashCode
        /// </summary>
        public override int GetHashCode()
        {
            // Equals compares by value, so the hash follows the same value rules.
            switch (FType)
            {
                case TypeCode.Object:
                case TypeCode.DBNull:
                case TypeCode.Empty:
                    return FType.GetHashCode();
                case TypeCode.String:
                    return StringComparer.CurrentCulture.GetHashCode((String)FBase);
                default:
                    return FBase.GetHashCode();
            }
        }
        /// <summary>
        /// 轉換為字串
        /// </summary>
        /// <returns>字串</returns>
        public override string ToString()
        {
            return FBase.ToString();
        }
    }
}
