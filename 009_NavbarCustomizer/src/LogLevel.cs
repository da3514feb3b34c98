/*
 * Defines five log levels, implicitly numbered 0 (DEBUG) through 4 (FATAL).
 */
namespace NavbarCustomizer
{
    public enum LogLevel
    {
        DEBUG,
        INFO,
        WARNING,
        ERROR,
        FATAL
    }
}
