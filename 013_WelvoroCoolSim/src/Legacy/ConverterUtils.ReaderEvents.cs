/*
 * Keeps a stack of InfoPacket records that tracks where a reader is inside a nested document while
 * loading it. AtStartOfReadDocument seeds the stack with a packet whose ParentComm is the
 * CoolSimDoc. Each AtStart or Insert method then pushes a packet linked to the current top, and
 * AtEndOfBlock pops one, so every start call needs a matching end call. The container methods also
 * attach the container they find or create to the ParentComm of the packet they hang under,
 * building the comm tree as the read goes on. A map shared across calls lets some container types
 * reuse the parent packet recorded for an earlier container with the same type and id.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Legacy
{
    public partial class ConverterUtils
    {
        public static ICommBase GetChild(IContainerComm container, string path)
        {
            return null;
        }

        /// <summary>
        /// Returns the packet on top of the stack without removing it, or null when no block is
        /// open.
        /// </summary>
        public static InfoPacket GetLastPacket()
        {
            if (m_parseStatus.Count == 0)
                return null;

            return m_parseStatus.Peek();
        }

        /// <summary>
        /// Hands out the live stack itself, so pushes and pops by the caller change the state every
        /// other method here reads.
        /// </summary>
        public static Stack<InfoPacket> GetPacketStack()
        {
            return m_parseStatus;
        }

        /// <summary>
        /// Start a new line by pushing a new info_packet on the stack
        /// </summary>
        public static int AtStartOfObject()
        {
            var packet = new InfoPacket();

            packet.Status = LocalAction.ObjectHasStarted;

            // The first packet pushed has no parent; later ones link to the current top, so
            // following ParentPacket leads back to the bottom of the stack.
            if (m_parseStatus.Count > 0)
            {
                packet.ParentPacket = m_parseStatus.Peek();
            }

            m_parseStatus.Push(packet);

            // The result is the new depth; e.g. with only the document packet on the stack this
            // returns 2.
            return m_parseStatus.Count;
        }

        public static int AtStartOfArrayContainer(CoolSimDoc doc, string type)
        {
            // Clearing here empties the map of remembered parents, so only entries added after the
            // latest call of this overload can be reused.
            m_containerDictionary.Clear();
            return AtStartOfArrayContainer(doc, type, "");
        }

        public static int AtStartOfArrayContainer(CoolSimDoc doc, string type, string id)
        {
            // Key for the shared map and the packet id; e.g. type "Duct Container" with id "7"
            // gives "Duct Container:7", and an empty id gives "Duct Container:".
            var containerId = type + ":" + id;

            // parentContainerCreated marks a container that is new and still has to be added to a
            // parent; skipParentContainer marks a type whose parent packet may come from the
            // shared map instead of the stack top.
            bool parentContainerCreated = false;
            bool skipParentContainer = false;

            var infoPacket = new InfoPacket();
            infoPacket.Status = LocalAction.ObjectArrayContainerStarted;
            infoPacket.Id = containerId;

            // With an empty stack there is no parent and control falls through to the exception
            // below, so AtStartOfReadDocument must have run first.
            if (m_parseStatus.Count > 0)
            {
                infoPacket.ParentPacket = m_parseStatus.Peek();

                // Most types first look up an existing child of the document by a fixed name and
                // only create a new container when the lookup returns null; the cast requires a
                // found child to be of that container type.
                switch (type)
                {
                    case "Crac Container":
                        infoPacket.ParentComm = (CracContainer)doc.GetChildByName("Crac Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new CracContainer();
                            parentContainerCreated = true;
                        }

                        break;

                    case "Rack Container":
                        infoPacket.ParentComm = (RackRowContainer)doc.GetChildByName("Rack Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new RackRowContainer();
                            parentContainerCreated = true;
                        }

                        break;

                    case "TileRow Container":
                        // Tile rows are never looked up; each call makes a fresh container.
                        infoPacket.ParentComm = new TileRowContainer();
                        parentContainerCreated = true;
                        break;

                    case "Tile Container":

                        infoPacket.ParentComm = (TileRowContainer)doc.GetChildByName("Tile Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new TileRowContainer();
                            parentContainerCreated = true;
                        }

                        break;
                    case "Block Container":
                        infoPacket.ParentComm = (BlockContainer)doc.GetChildByName("Block Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new BlockContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "Baffle Container":
                        infoPacket.ParentComm = (BaffleContainer)doc.GetChildByName("Baffle Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new BaffleContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "Cable Container":
                        infoPacket.ParentComm = (CableContainer)doc.GetChildByName("Cable Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new CableContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "Grill Container":
                        infoPacket.ParentComm = (GrillContainer)doc.GetChildByName("Grill Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new GrillContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "Duct Container":
                        infoPacket.ParentComm = (DuctContainer)doc.GetChildByName("Duct Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new DuctContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "SubDuct Container":
                        // The SubDuct, Main Diffuser, SubDuct Diffusers and Inline Crac types are
                        // always new and are placed under the packet remembered for their key.
                        infoPacket.ParentComm = new DuctContainer();
                        parentContainerCreated = true;
                        skipParentContainer = true;
                        break;

                    case "Diffuser Container":
                        infoPacket.ParentComm = (DiffuserContainer)doc.GetChildByName("Diffuser Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new DiffuserContainer();
                            parentContainerCreated = true;
                        }
                        break;

                    case "Main Diffuser Container":
                        infoPacket.ParentComm = new DiffuserContainer();
                        parentContainerCreated = true;
                        skipParentContainer = true;
                        break;

                    case "SubDuct Diffusers Container":
                        infoPacket.ParentComm = new DiffuserContainer();
                        parentContainerCreated = true;
                        skipParentContainer = true;
                        break;

                    case "Inline Crac Container":
                        infoPacket.ParentComm = new InlineCracContainer();
                        parentContainerCreated = true;
                        skipParentContainer = true;
                        break;

                    case "Adaptive Tile Groups":
                        infoPacket.ParentComm = (IContainerComm)doc.GetChildByName(type);

                        // Here skipParentContainer is set only when no existing group was found,
                        // so a found group is neither re-parented nor added again.
                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new SimpleContainerComm();
                            parentContainerCreated = true;
                            skipParentContainer = true;
                        }
                        break;

                    case "Supplemental Cooling Container":
                        infoPacket.ParentComm = (SupplementalCoolingContainer)doc.GetChildByName("Supplemental Cooling Container");

                        if (infoPacket.ParentComm == null)
                        {
                            infoPacket.ParentComm = new SupplementalCoolingContainer();
                            parentContainerCreated = true;
                        }

                        break;


                    default:
                        // Any type name not listed gets a new generic container.
                        infoPacket.ParentComm = new SimpleContainerComm();
                        parentContainerCreated = true;
                        break;
                }

                // The name is overwritten with the type string, also on containers taken from the
                // document.
                infoPacket.ParentComm.Name = type;

                if (parentContainerCreated)
                {
                    if (skipParentContainer)
                    {
                        // The first call for a key records the stack-top packet as parent; a later
                        // call with the same key, e.g. a second "SubDuct Container:3", attaches
                        // its new container under that recorded packet instead of under the
                        // current top.
                        if (m_containerDictionary.ContainsKey(containerId))
                        {
                            infoPacket.ParentPacket = m_containerDictionary[containerId];
                        }
                        else
                        {
                            m_containerDictionary[containerId] = infoPacket.ParentPacket;
                        }
                    }

                    // A found container is already in the document, so only newly created ones are
                    // added; the add is skipped when the parent packet or its comm is null.
                    if (infoPacket.ParentPacket != null && infoPacket.ParentPacket.ParentComm != null)
                        infoPacket.ParentPacket.ParentComm.Add((ICommBase)(CommBase)infoPacket.ParentComm);
                }

                // The packet is pushed even when its container was found rather than made, so
                // every call needs a later AtEndOfBlock.
                m_parseStatus.Push(infoPacket);

                return m_parseStatus.Count;
            }

            throw new Exception("AtStartOfArrayContainer m_parseStatus.Peek() == null");
        }

        public static int AtStartOfIteration(int pos, int numItems)
        {
            return AtStartOfIteration(pos, numItems, "");
        }

        public static int AtStartOfIteration(int pos, int numItems, string id)
        {
            var packet = new InfoPacket();
            // Stack Peek throws on an empty stack, so an iteration must sit inside an open block.
            packet.ParentPacket = m_parseStatus.Peek();
            packet.Status = LocalAction.IterationHasStarted;
            // Count and Pos record the item total and current index of the loop, e.g. item 2 of 5;
            // no comm object is made for an iteration.
            packet.Count = numItems;
            packet.Pos = pos;
            packet.Id = id;
            m_parseStatus.Push(packet);

            return m_parseStatus.Count;
        }

        public static int InsertContainer(string name)
        {
            var infoPacket = new InfoPacket();
            infoPacket.ParentPacket = m_parseStatus.Peek();
            // The inserted container copies its parent's status and is attached to the parent's
            // comm at once, so the parent packet must carry a non-null ParentComm.
            infoPacket.Status = infoPacket.ParentPacket.Status;
            infoPacket.ParentComm = new SimpleContainerComm();
            infoPacket.ParentComm.Name = name;
            // The description "Inserted" tags containers made by this method.
            infoPacket.ParentComm.Description = "Inserted";
            infoPacket.ParentPacket.ParentComm.Add((ICommBase)(CommBase)infoPacket.ParentComm);
            m_parseStatus.Push(infoPacket);

            return m_parseStatus.Count;
        }

        public static int AtStartOfArray(int pos, int numItems, string name)
        {
            var packet = new InfoPacket();
            packet.Status = LocalAction.InsideArray;
            packet.ParentComm = new SimpleContainerComm();
            packet.ParentPacket = m_parseStatus.Peek();
            // Unlike the container path, the array's new container is added under the given name
            // right away, with no lookup in the document.
            packet.ParentPacket.ParentComm.Add(name, (ICommBase)(CommBase)packet.ParentComm);
            packet.Count = numItems;
            packet.Pos = pos;
            m_parseStatus.Push(packet);

            return m_parseStatus.Count;
        }
    
        public static int  AtEndOfBlock()
        {
            // Stack Pop throws on an empty stack; the popped packet is kept as the last finished
            // one, apart from the stack top that GetLastPacket returns.
            InfoPacket current = m_parseStatus.Pop();
            m_lastInfoPacket = current;

            // Returns the depth left; e.g. closing the document packet from AtStartOfReadDocument
            // with nothing else open returns 0.
            return m_parseStatus.Count;
        }

        public static InputStreamIntercept KickoffReader(System.IO.StreamReader reader)
        {
            // Resets the shared load state before wrapping the reader, without touching the packet
            // stack.
            StreamData.StartNewLoad();
            return new InputStreamIntercept(reader);
        }

        public static InputStreamIntercept AtStartOfReadDocument(CoolSimDoc doc, System.IO.StreamReader reader)
        {
            StreamData.StartNewLoad();
            // The root packet holds the document as its ParentComm, so top-level containers found
            // by name in the document or added to it hang under this packet.
            var packet = new InfoPacket();
            packet.ParentComm = doc;
            packet.ParentName = "";
            m_parseStatus.Push(packet);

            // PriroLio passes no reader when it writes a model it has already read into the
            // document; there is then no stream to intercept.
            return reader == null ? null : new InputStreamIntercept(reader);
        }
    }
}
