namespace JalvaTec
{
    // Özel amaçlı programlarımızın listesi.
    public enum ProgramType
    {
        /// <summary>
        /// The order fixes the numeric values of the members, so new entries belong at the end.
        /// </summary>
        LANRAVEX,   // AÖL 
        LANRAVEX_UPDATE,   // AÖL Demo sürümü güncelleme programı
        LANRAVEX_OGRT,   // AÖL Demo sürümü güncelleme programı
        DDP,   // SELNONOR Destek ve Denetim Programı
        SENASYS,  // SELNONOR Veri sistemi
        HAVUZ,   // SELNONOR HAVUZ Sýný, Soru Yönetim Sistemi
        SMS,   // SELNONOR SMS
        ALPMX,  // Selnonor Online Aðý Hýzlandýrmak Ýçin Kullana Bilirsiniz.
        AMMYY,   // Uzaktan baðlanma
        ANYDESK     // Uzaktan baðlanma
    }


    // Lisans yüklemeden dönen sonuç deðerleri
    public enum ProcessResult
    {
        /// <summary>
        /// The values are explicit so stored or transmitted codes keep their meaning.
        /// </summary>
        Demo = 0,
        Prodoct = 1,
        KurumKodYok = 2,
        LisansYukleme_OK = 3,
        LisansYukleme_FAIL = 4,
        Web_KurumDetayYukleme_OK = 5,
        Web_KurumDetayYukleme_FAIL = 6,
        Web_GuncellemeYukleme_OK = 7,
        Web_GuncellemeYukleme_FAIL = 8
    }

 }
