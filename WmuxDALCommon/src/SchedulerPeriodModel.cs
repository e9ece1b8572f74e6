/*
 * Property holders for an access token, an extended token that adds a client id, and a wrapper
 * holding one under data.
 */
using System;

using WmuxCommonCS;
using WmuxDALIntefaces;

public class AccessToken
{
    public String access_token { get; set; }
}

public class AccessTokenExt : AccessToken
{
    public String clientId { get; set; }
}

public class AccessTokenWrapper
{
    public AccessTokenExt data { get; set; }
}
