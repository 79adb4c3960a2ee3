/*
 * A three-value status enum with no logic of its own.
 */
using Microsoft.CodeAnalysis;

namespace MultiLangCodeParser
{
    public enum NamespaceUpdateStatus
    {
        /// <summary>
        /// Value zero, so an unset status defaults to OK.
        /// </summary>
        OK,
        Failed,
        NoneRequired
    }
}
