using System;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Calendar ids as SharePoint regional settings hold them (SPRegionalSettings.CalendarType).
    /// </summary>
    public enum CalendarType
    {
        Gregorian = 1,
        Japanese = 3,
        Korean = 5,
        Hijri = 6,
        ThaiBuddhist = 7,
        Hebrew = 8,
        Gregorian_MiddleEastFrench = 9,
        Gregorian_Arabic = 10,
        Gregorian_TransliteratedEnglish = 11,
        Gregorian_TransliteratedFrench = 12
    }
}
