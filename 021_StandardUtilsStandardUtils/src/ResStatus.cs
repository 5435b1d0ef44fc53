/*
 * Declares four result states; undetermined comes first, so it is the zero default of an unset
 * value.
 */
using System.Security.Cryptography;

public enum ResStatus
{
    undetermined,
    canMitigate,
    canignore,
    beamRule
}
