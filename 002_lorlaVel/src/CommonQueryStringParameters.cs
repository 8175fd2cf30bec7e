namespace lorlaVel
{
    /// <summary>
    /// Member names are the query string keys themselves, so renaming one changes the key sent or
    /// read.
    /// </summary>
    public enum CommonQueryStringParameters
    {
        bL_sk = 0,//API SECRET KEY
        bL_et = 1,//ENTITY
        bL_rurl = 2,//REFERRAL URL
        bL_ct = 3,//CONNECTOR TYPE
        bL_pk = 4,//PROVISION KEY
        bL_ec = 5,//ERROR CODE
        bL_em = 6,//ERROR MESSAGE
        bL_sm = 7,//STATUS MESSAGE

        /// <summary>
        /// Keys from here on have no inline description.
        /// </summary>
        bL_loginDomain = 8,
        bL_edition = 9,
        bL_productCode = 10,
        bL_partner = 11,
        bL_partner2 = 12,
        bL_customDomainUrl = 13,
        bL_cartUid = 14,
        bL_cartExternalId = 15,
        bL_cartSourceExternalId = 16,
        bL_snippetArgs = 17,
        bL_section = 18
    }


}
