/*
 * HTTP verbs a Hydrogen request reports through GetHttpMethod: GET, POST, PUT, DELETE.
 */
namespace TELSARA.Computing
{
    public enum HttpMethod
    {
        GET,
        POST,
        PUT,
        DELETE
    }
}
