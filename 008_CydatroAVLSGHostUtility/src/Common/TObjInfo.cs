/*
 * Reads an object's public properties and fields by reflection and returns each one's name with
 * its value as text. IncludeTypes picks which of the two kinds are collected. Other member kinds,
 * indexers and members whose value is null are left out of the result.
 */
using System;
using System.Reflection;
using System.Collections.Generic;

namespace Cydatro.AVLS.GHost.Utility.Common
{
    /// <summary>
    /// 物件工具
    /// </summary>
    public class TObjInfo
    {
        /// <summary>
        /// 物件成員資訊
        /// </summary>
        public struct SObjMember
        {
            public String Name;
            public String Value;
        }
        /// <summary>
        /// 取得物件成員資訊
        /// </summary>
        /// <param name="aobj">目標物件</param>
        /// <param name="IncludeTypes">包含的類型</param>
        public static SObjMember[] GetMemberInfo(Object aobj, MemberTypes []IncludeTypes)
        {
            Type ObjType = aobj.GetType();
            // GetMembers with no arguments returns public instance and static members, so static
            // properties and fields are read as well; the order of the result follows this array.
            MemberInfo[] MemInfos = ObjType.GetMembers();
            List<SObjMember> Outs = new List<SObjMember>();

            foreach (MemberInfo Info in MemInfos)
            {
                // Methods, events, constructors and nested types match neither case and are
                // skipped.
                switch (Info.MemberType)
                {
                    case MemberTypes.Property:
                        if (IsMemberTypeInArray(IncludeTypes, MemberTypes.Property))
                        {
                            // The member itself is used rather than a lookup by name, since
                            // properties may share a name, for example overloaded indexers.
                            // Indexers are skipped, as they cannot be read without an index.
                            PropertyInfo thisInfo = (PropertyInfo)Info;
                            if (thisInfo.GetIndexParameters().Length > 0)
                                break;
                            SObjMember aMember = new SObjMember();
                            aMember.Name = Info.Name;
                            // An exception thrown by a getter reaches the caller wrapped in
                            // TargetInvocationException and ends the whole call.
                            Object ObjVal = thisInfo.GetValue(aobj, null);
                            if (ObjVal != null)
                            {
                                aMember.Value = ObjVal.ToString();
                                Outs.Add(aMember);
                            }
                        }
                        break;
                    case MemberTypes.Field:
                        if (IsMemberTypeInArray(IncludeTypes, MemberTypes.Field))
                        {
                            // The field is fetched again by its name; GetField with only a name
                            // searches public members.
                            FieldInfo thisInfo = ObjType.GetField(Info.Name);
                            SObjMember aMember = new SObjMember();
                            aMember.Name = Info.Name;
                            Object ObjVal = thisInfo.GetValue(aobj);
                            if (ObjVal != null)
                            {
                                aMember.Value = ObjVal.ToString();
                                Outs.Add(aMember);
                            }
                        }
                        break;
                }

            }
            return Outs.ToArray();
        }
        /// <summary>
        /// Linear scan; an empty array, or one without Target, gives false, and if neither kind is
        /// found GetMemberInfo returns an empty array.
        /// </summary>
        private static Boolean IsMemberTypeInArray(MemberTypes[] Source, MemberTypes Target)
        {
            foreach (MemberTypes Types in Source)
            {
                if (Types == Target)
                    return true;
            }
            return false;
        }
    }
}
