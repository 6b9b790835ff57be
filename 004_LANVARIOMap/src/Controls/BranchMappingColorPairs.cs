/*
 * Pairs a string key with a serializable color so that the pairing can be persisted.
 */
using LANVARIO.Map.Entities;
using System;
using System.Drawing;
namespace LANVARIO.Map.Controls
{
    [Serializable]
    public class BranchMappingColorPairs
    {
        public string key { get; set; }
        public ColorSerializable Color { get; set; }
    }
}
