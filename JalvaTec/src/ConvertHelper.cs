using System;
using System.Windows.Forms;
using System.Globalization;

namespace JalvaTec
{
    public class ConvertHelper
    {
        /// <summary>
        /// Formatlamada kullanılacak kültür tipinin belirlenmesi
        /// </summary>
        /// <returns>IFormatProvider</returns>
        public static IFormatProvider DefaultFormatProvider()
        {
            // Fixes Turkish formatting, where ',' is the decimal separator, regardless of the
            // machine culture.
            return new CultureInfo("tr-TR");
        }

        /// <summary>
        /// Girilen değerleri generic olarak verilen türe çevirir.
        /// Hatalı dönüşümde exception fırlatır
        /// Eğer value objesinin değeri null ise defaultValue objesinin değerini kullanır
        /// </summary>
        /// <typeparam name="T">Değerin dönüştürüleceği tip</typeparam>
        /// <param name="value">Dönüştürülecek olan değer</param>
        /// <param name="defaultValue">Eğer value objesinin değeri null ise defaultValue objesinin değerini kullanır</param>
        /// <returns>Dönüştürülmüş Tip</returns>
        public static T ConvertTo<T>(object value, object defaultValue)
        {
            // DBNull from database reads is treated like null.
            if (value == null || value == DBNull.Value)
                value = defaultValue;

            return ConvertTo<T>(value);
        }

        /// <summary>
        /// Girilen değerleri generic olarak verilen türe çevirir.
        /// Hatalı dönüşümde exception fırlatır
        /// </summary>
        /// <typeparam name="T">Değerin dönüştürüleceği tip</typeparam>
        /// <param name="value">Dönüştürülecek olan değer</param>
        /// <returns>Dönüştürülmüş Tip</returns>
        public static T ConvertTo<T>(object value)
        {
            return Converter<T>(value);
        }

        private static T Converter<T>(object value)
        {
            Type t = typeof(T);

            #region
            // For nullable targets, null or DBNull returns null, and other values convert to the
            // underlying type.
            if (t.Name == "Nullable`1")
            {
                
                if (value == DBNull.Value) 
                    value = null;
                if (value == null) 
                    return (T)value;
    
                if (typeof(T) == typeof(DateTime?))
                {
                    t = typeof(DateTime);
                }
                else if (typeof(T) == typeof(long?))
                {
                    t = typeof(long);
                }
                else if (typeof(T) == typeof(int?))
                {
                    t = typeof(int);
                }
                else if (typeof(T) == typeof(decimal?))
                {
                    t = typeof(decimal);
                }
                else
                {
                    t = Nullable.GetUnderlyingType(t);
                }
            }
            #endregion
            try
            {
                // Non-IConvertible values are only cast, which fails unless the value is already a
                // T.
                if (value is IConvertible)
                    return (T)Convert.ChangeType(value, t, DefaultFormatProvider());

                return (T)value;
            }
            catch(Exception e)
            {
                throw new Exception(string.Format("{0} değeri {1} tipine dönüştürülemez. Hata:{2}", value, typeof(T).ToString(), e.Message));
            }

        }


        /// <summary>
        /// Yuvarlama
        /// </summary>
        /// <example>Round(a, 2)</example>
        public static decimal? Round(decimal? number, int decimals)
        {
            if (!number.HasValue) return null;
            // Midpoints round away from zero: 2.345 at 2 digits gives 2.35.
            return Math.Round(number.Value, decimals, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// Küsüratından kırpma
        /// </summary>
        /// <example>Truncate(a, 2)</example>
        public static decimal? Truncate(decimal? number, int decimals)
        {
            if (!number.HasValue) return null;
            // ToString uses the current culture, so both ',' and '.' are searched as the decimal
            // separator.
            string strNumber = number.Value.ToString();
            int index = strNumber.IndexOf(',', 0);
            if (index == -1)
                index = strNumber.IndexOf('.', 0);
            if (index == -1)
                return number;

            // Keeps that many digits after the separator: "12,3456" with 2 gives "12,34".
            int takeLength = index + decimals + 1;
            if (strNumber.Length < takeLength)
                takeLength = strNumber.Length;

            strNumber = strNumber.Substring(0, takeLength);

            // Parsing also uses the current culture, matching the separator produced above.
            return Convert.ToDecimal(strNumber);
        }
    }

}
