/*
 * Stores type definitions keyed by name, as the dictionary it extends, and keeps a second map from
 * token to the same TypeDef objects. Add fills both maps, and ClearCollection disposes every
 * stored type and then empties both maps.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    [DefaultMember("Item")]
    public class TypeDefCollection : Dictionary<string, TypeDef>
    {
        private readonly Dictionary<uint, TypeDef> m_TokenMap = new Dictionary<uint, TypeDef>();
        private bool m_IsDisposed;

        //------------------------------------------+

        public TypeDefCollection()
        {
            m_IsDisposed = false;
        } // TypeDefCollection

        //------------------------------------------+

        public void Add(TypeDef NewTypeDef, uint Token, string Index)
        {
            // The name is added first: a duplicate name throws before the token map is touched,
            // while a duplicate token throws after the name entry has already been added.
            Add(Index, NewTypeDef);
            m_TokenMap.Add(Token, NewTypeDef);
        } // Add

        //------------------------------------------+

        public TypeDef GetByToken(uint Token)
        {
            // A token that is not present gives null instead of throwing KeyNotFoundException.
            if (m_TokenMap.ContainsKey(Token))
                return (m_TokenMap[Token]);

            return (null);
        } // GetByToken

        //------------------------------------------+

        public TypeDef GetByName(string Index)
        {
            if (ContainsKey(Index))
                return (this[Index]);

            return null;
        } // GetByName

        //------------------------------------------+

        public void ClearCollection()
        {
            // A TypeDef's disposal only clears its own fields and does not remove it from this
            // dictionary, so the dictionary is not changed while Values is being enumerated.
            foreach (TypeDef pTypeDef in Values)
            {
                if (pTypeDef != null)
                    pTypeDef.Dispose();
            } // for

            Clear();
            m_TokenMap.Clear();
        } // ClearCollection
    } // TypeDefCollection
} // MetaDataUtilCLR
