/*
 * Pairs a ClientAjaxResult status with a KurumInfo record whose fields are all strings. Both
 * nested objects are created at construction, so neither starts as null.
 */
namespace JalvaTec
{
    public class RemoteLisansInfo
    {
        public ClientAjaxResult ProcessResult = new ClientAjaxResult();
        public KurumInfo KurumBilgi = new KurumInfo();

        public RemoteLisansInfo()
        {

        }
    }


    public class KurumInfo
    {
        public string id;
        public string kurum_ad;
        public string surum;
        public string son_guncelleme_tarih;
        public string guncelleme_kalan_sure;
        public string can_update;


        public KurumInfo()
        {
        }
    }
}
