/*
 * A geometry comm that implements IBlock and carries two editable state properties: a block type
 * that starts as NotSpecified and a free-text list of available block types that starts empty.
 * Both properties are virtual wrappers over protected fields, so subclasses can override them or
 * set the fields directly.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.AtomLists;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Block comm class.
    /// It implement IBlock interface.
    /// </summary> 
    public class Block : GeometryComm, IBlock
        {
        #region Fields

        /// <summary>
        /// BlockType
        /// </summary>
        protected BlockTypes m_blockType = BlockTypes.NotSpecified;

        [Category("Block")]
        [Description("The type of block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual BlockTypes BlockType
            {
            get
                {
                return m_blockType;
                }
            set
                {
                // No validation: any BlockTypes value, including NotSpecified, is stored as given.
                m_blockType = value;
                }
            }
        [Category("Block")]
        [Description("The type of block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AvailableBlockTypes
            {
            get
                {
                return m_availableBlockTypes;
                }
            set
                {
                m_availableBlockTypes = value;
                }
            }
        /// <summary>
        /// Starts as an empty string, not null, so AvailableBlockTypes returns an empty value until
        /// something sets it.
        /// </summary>
        protected string m_availableBlockTypes = "";

        #endregion

        #region Constructors


        ///<summary>
        /// Basic block comm default constructor.
        /// Does nothing
        /// </summary>
        public Block()
            {

            }

        #endregion
        }
    }
