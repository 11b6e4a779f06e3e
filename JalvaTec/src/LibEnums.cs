namespace JalvaTec
{
    // Özel amaçlı programlarımızın listesi.
    /// <summary>
    /// The order fixes the numeric values of the members, so new entries belong at the end.
    /// </summary>
    public enum ProgramType
    {
        LANRAVEX,   // AÖL 
        LANRAVEX_UPDATE,   // AÖL Demo sürümü güncelleme programı
        LANRAVEX_OGRT,   // AÖL Demo sürümü güncelleme programı
        DDP,   // SELNONOR Destek ve Denetim Programı
        SENASYS,  // SELNONOR Veri sistemi
        HAVUZ,   // SELNONOR HAVUZ Sını, Soru Yönetim Sistemi
        SMS,   // SELNONOR SMS
        ALPMX,  // Selnonor Online Ağı Hızlandırmak İçin Kullana Bilirsiniz.
        AMMYY,   // Uzaktan bağlanma
        ANYDESK     // Uzaktan bağlanma
    }


    // Lisans yüklemeden dönen sonuç değerleri
    /// <summary>
    /// The values are explicit so stored or transmitted codes keep their meaning.
    /// </summary>
    public enum ProcessResult
    {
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
