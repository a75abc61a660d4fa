/*
 * Evaluates an expression tree by walking it node by node and turning each node into an FMValue
 * through EvalUtil calls, passing the same FMRuntimeEnv down to every call. exprEval is the entry
 * point. expr handles operators and literals and passes references, indexing, field access, names
 * and function calls to primaryExpression, which uses parenArgs to gather call arguments. Each
 * rule reads the node it is given and stores the node to continue from in the shared retTree_
 * field, and callers reload _t from retTree_ right after every call. While inputState.guessing is
 * above zero, nodes are matched but no EvalUtil method is called.
 */
namespace GardeFen.ExpressionLanguage.ELRDBasic {
  using System;
  using System.Collections;
  using System.Security;
  
  using Conversion = System.Convert;
  
  using TreeParser = antlr.TreeParser;
  using AST = antlr.collections.AST;
  using BitSet = antlr.collections.impl.BitSet;
  using NoViableAltException = antlr.NoViableAltException;
  using RecognitionException = antlr.RecognitionException;
  
  using GardeFen.ExpressionLanguage.ELUtil;
  using GardeFen.ExpressionLanguage.Common;
  using GardeFen.Configurator.RDFoundationModel;
  
public 	class RDBasicEvalTreeWalker : TreeParser {
	/// <summary>
	/// Node Type values are compared against these numbers, so each must equal the same-named
	/// constant in RDBasicEvalTreeWalkerTokenTypes and the index of its name in tokenNames_.
	/// </summary>
	public const int EOF = 1;
	public const int NULL_TREE_LOOKAHEAD = 3;
	public const int LNOT = 4;
	public const int LOR = 5;
	public const int LAND = 6;
	public const int LXOR = 7;
	public const int EQUAL = 8;
	public const int NOT_EQUAL = 9;
	public const int LTHAN = 10;
	public const int GTHAN = 11;
	public const int LE = 12;
	public const int GE = 13;
	public const int REFROOT = 14;
	public const int REFSELF = 15;
	public const int REFSELFIDX = 16;
	public const int REFPARENT = 17;
	public const int REFPARAM = 18;
	public const int TRUE = 19;
	public const int FALSE = 20;
	public const int UNARY_PLUS = 21;
	public const int UNARY_MINUS = 22;
	public const int INDEX_OP = 23;
	public const int PLUS = 24;
	public const int MINUS = 25;
	public const int STAR = 26;
	public const int DIV = 27;
	public const int EXP = 28;
	public const int ID = 29;
	public const int LPAREN = 30;
	public const int LBRACK = 31;
	public const int RBRACK = 32;
	public const int DOT = 33;
	public const int COMMA = 34;
	public const int RPAREN = 35;
	public const int INTEGER_LITERAL = 36;
	public const int REAL_LITERAL = 37;
	public const int STRING_LITERAL = 38;
	public const int WS = 39;
	public const int NEWLINE = 40;
	public const int SL_COMMENT = 41;
	public const int ESC = 42;
	public const int DECIMAL_DIGIT = 43;
	public const int EXPONENT_PART = 44;
	public const int SIGN = 45;
	public const int QUOTE = 46;

	/// <summary>
	/// Gives the base TreeParser the name table, indexed by token type number.
	/// </summary>
	public RDBasicEvalTreeWalker() {
		tokenNames = tokenNames_;
	}

	/// <summary>
	/// Takes the environment as a plain object and returns the value of the subtree at _t, or null
	/// while guessing.
	/// </summary>
	public  object  exprEval(AST _t,
		object envRuntime
	) {		object ret;
		
		AST exprEval_AST_in = (AST)_t;
		// Throws InvalidCastException if envRuntime is some other non-null type.
		FMRuntimeEnv env = (FMRuntimeEnv)envRuntime;
		ret = null;
		
		
		FMValue rt;
		
		
		rt=expr(_t,env);
		_t = retTree_;
		if (0 == inputState.guessing)
		{
			ret = rt;
		}
		retTree_ = _t;
		return ret;
	}
	
	/// <summary>
	/// Evaluates the subtree rooted at _t and leaves the node after it in retTree_. Operands are
	/// evaluated left to right before the operator's EvalUtil method runs.
	/// </summary>
	public FMValue  expr(AST _t,
		FMRuntimeEnv env
	) {		FMValue ret;
		
		AST expr_AST_in = (AST)_t;
		AST l = null;
		AST s = null;
		AST t = null;
		AST dcm = null;
		AST sl = null;
		AST gt = null;
		AST lt = null;
		AST ge = null;
		AST le = null;
		AST ltg = null;
		AST lx = null;
		AST lo = null;
		AST lta = null;
		AST ln = null;
		ret = null;
		
		// A missing node arrives as ASTNULL rather than null, so _t.Type can be read in the
		// switch.
		if (_t == null) _t = ASTNULL;
		FMValue loper, roper;
		
			switch ( _t.Type ) {
			case UNARY_PLUS:
			{
				// Save the operator node, descend into its child for the operand, then return to
				// the saved node and step to its sibling. Without the restore, the walk would
				// carry on inside the operand's subtree.
				AST __t460 = _t;
				AST tmp1_AST_in = (AST)_t;
				match(_t,UNARY_PLUS);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				_t = __t460;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalUnaryPlus(env, loper);
				}
				break;
			}
			case UNARY_MINUS:
			{
				AST __t461 = _t;
				AST tmp2_AST_in = (AST)_t;
				match(_t,UNARY_MINUS);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				_t = __t461;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalUnaryMinus(env, loper);
				}
				break;
			}
			case PLUS:
			{
				AST __t462 = _t;
				AST tmp3_AST_in = (AST)_t;
				match(_t,PLUS);
				_t = _t.getFirstChild();
				// The right operand starts where the left one ended. For 1 + 2 the PLUS node has
				// children 1 and 2; the first expr reads 1 and leaves 2 in retTree_, and the
				// second expr reads 2.
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t462;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalPlus(env, loper, roper);
				}
				break;
			}
			case MINUS:
			{
				AST __t463 = _t;
				AST tmp4_AST_in = (AST)_t;
				match(_t,MINUS);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t463;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalMinus(env, loper, roper);
				}
				break;
			}
			case STAR:
			{
				AST __t464 = _t;
				AST tmp5_AST_in = (AST)_t;
				match(_t,STAR);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t464;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalStar(env, loper, roper);
				}
				break;
			}
			case DIV:
			{
				AST __t465 = _t;
				AST tmp6_AST_in = (AST)_t;
				match(_t,DIV);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t465;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalDiv(env, loper, roper);
				}
				break;
			}
			case EXP:
			{
				AST __t466 = _t;
				AST tmp7_AST_in = (AST)_t;
				match(_t,EXP);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t466;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalExp(env, loper, roper);
				}
				break;
			}
			case INTEGER_LITERAL:
			{
				// Leaf node: its raw text goes to EvalUtil for conversion, and with no children
				// the walk moves straight to the next sibling.
				l = _t;
				AST l_AST_in = (AST)_t;
				match(_t,INTEGER_LITERAL);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalIntegerLiteral(env, l.getText());
				}
				break;
			}
			case STRING_LITERAL:
			{
				s = _t;
				AST s_AST_in = (AST)_t;
				match(_t,STRING_LITERAL);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalStringLiteral(env, s.getText());
				}
				break;
			}
			case REAL_LITERAL:
			{
				t = _t;
				AST t_AST_in = (AST)_t;
				match(_t,REAL_LITERAL);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalRealLiteral(env, t.getText());
				}
				break;
			}
			case TRUE:
			{
				// The value comes from the node type alone; the node text is not read.
				AST tmp8_AST_in = (AST)_t;
				match(_t,TRUE);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalBooleanLiteral(env, true);
				}
				break;
			}
			case FALSE:
			{
				AST tmp9_AST_in = (AST)_t;
				match(_t,FALSE);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalBooleanLiteral(env, false);
				}
				break;
			}
			case LTHAN:
			{
				AST __t468 = _t;
				lt = _t==ASTNULL ? null :(AST)_t;
				AST lt_AST_in = (AST)_t;
				match(_t,LTHAN);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t468;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLessThan(env, loper, roper);
				}
				break;
			}
			case GTHAN:
			{
				AST __t469 = _t;
				gt = _t==ASTNULL ? null :(AST)_t;
				AST gt_AST_in = (AST)_t;
				match(_t,GTHAN);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t469;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalGreaterThan(env, loper, roper);
				}
				break;
			}
			case LE:
			{
				AST __t470 = _t;
				le = _t==ASTNULL ? null :(AST)_t;
				AST le_AST_in = (AST)_t;
				match(_t,LE);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t470;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLessThanOrEqual(env, loper, roper);
				}
				break;
			}
			case GE:
			{
				AST __t471 = _t;
				ge = _t==ASTNULL ? null :(AST)_t;
				AST ge_AST_in = (AST)_t;
				match(_t,GE);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t471;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalGreaterThanOrEqual(env, loper, roper);
				}
				break;
			}
			case EQUAL:
			{
				AST __t472 = _t;
				ltg = _t==ASTNULL ? null :(AST)_t;
				AST ltg_AST_in = (AST)_t;
				match(_t,EQUAL);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t472;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalEqual(env, loper, roper);
				}
				break;
			}
			case NOT_EQUAL:
			{
				AST __t473 = _t;
				lx = _t==ASTNULL ? null :(AST)_t;
				AST lx_AST_in = (AST)_t;
				match(_t,NOT_EQUAL);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t473;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalNotEqual(env, loper, roper);
				}
				break;
			}
			// Both operands are already evaluated before EvalLogicalAnd is called, so the right
			// side runs even when the left decides the result; the same holds for LOR and LXOR.
			case LAND:
			{
				AST __t474 = _t;
				lo = _t==ASTNULL ? null :(AST)_t;
				AST lo_AST_in = (AST)_t;
				match(_t,LAND);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t474;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLogicalAnd(env, loper, roper);
				}
				break;
			}
			case LOR:
			{
				AST __t475 = _t;
				lta = _t==ASTNULL ? null :(AST)_t;
				AST lta_AST_in = (AST)_t;
				match(_t,LOR);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t475;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLogicalOr(env, loper, roper);
				}
				break;
			}
			case LXOR:
			{
				AST __t476 = _t;
				ln = _t==ASTNULL ? null :(AST)_t;
				AST ln_AST_in = (AST)_t;
				match(_t,LXOR);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				roper=expr(_t,env);
				_t = retTree_;
				_t = __t476;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLogicalXOr(env, loper, roper);
				}
				break;
			}
			case LNOT:
			{
				AST __t477 = _t;
				AST tmp10_AST_in = (AST)_t;
				match(_t,LNOT);
				_t = _t.getFirstChild();
				loper=expr(_t,env);
				_t = retTree_;
				_t = __t477;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					ret = EvalUtil.EvalLogicalNot(env, loper);
				}
				break;
			}
			// These node types are evaluated by primaryExpression, which sets retTree_ itself.
			case REFROOT:
			case REFSELF:
			case REFSELFIDX:
			case REFPARENT:
			case REFPARAM:
			case INDEX_OP:
			case ID:
			case DOT:
			{
				ret=primaryExpression(_t,env);
				_t = retTree_;
				break;
			}
			default:
			{
				// Any other node type, including ASTNULL, ends the walk with an exception.
				throw new NoViableAltException(_t);
			}
			 }
		retTree_ = _t;
		return ret;
	}
	
	/// <summary>
	/// Evaluates references, indexing, field access, variables and function calls, under the same
	/// retTree_ contract as expr.
	/// </summary>
	public FMValue  primaryExpression(AST _t,
		FMRuntimeEnv env
	) {		FMValue prim;
		
		AST primaryExpression_AST_in = (AST)_t;
		AST i = null;
		AST f = null;
		AST p_s = null;
		AST p_p = null;
		AST p_param = null;
		AST p_a = null;
		AST p_f = null;
		AST idd = null;
		AST id = null;
		prim = null;
		
		if (_t == null) _t = ASTNULL;
		FMValue parent, root, index;
		AST tmp_p=null;
			switch ( _t.Type ) {
			// The first child is evaluated as the value being indexed and the second as the index;
			// both may be full expressions.
			case INDEX_OP:
			{
				AST __t481 = _t;
				i = _t==ASTNULL ? null :(AST)_t;
				AST i_AST_in = (AST)_t;
				match(_t,INDEX_OP);
				_t = _t.getFirstChild();
				root=expr(_t,env);
				_t = retTree_;
				index=expr(_t,env);
				_t = retTree_;
				_t = __t481;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalIndexOp( env, root, index );
				}
				break;
			}
			// These reference forms read no children; their value depends on env alone.
			case REFSELF:
			{
				f = _t;
				AST f_AST_in = (AST)_t;
				match(_t,REFSELF);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalSelf(env);
				}
				break;
			}
			case REFSELFIDX:
			{
				p_s = _t;
				AST p_s_AST_in = (AST)_t;
				match(_t,REFSELFIDX);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalSelfIdx(env);
				}
				break;
			}
			case REFPARENT:
			{
				p_p = _t;
				AST p_p_AST_in = (AST)_t;
				match(_t,REFPARENT);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalParent(env);
				}
				break;
			}
			case REFROOT:
			{
				p_f = _t;
				AST p_f_AST_in = (AST)_t;
				match(_t,REFROOT);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalRoot(env);
				}
				break;
			}
			case REFPARAM:
			{
				p_param = _t;
				AST p_param_AST_in = (AST)_t;
				match(_t,REFPARAM);
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalParam( env );
				}
				break;
			}
			// The first child must be another primary expression and its sibling an ID whose text
			// names the field. Because that child can itself be a DOT, nested field accesses
			// resolve from the innermost one outward.
			case DOT:
			{
				AST __t479 = _t;
				tmp_p = _t==ASTNULL ? null :(AST)_t;
				AST tmp_p_AST_in = (AST)_t;
				match(_t,DOT);
				_t = _t.getFirstChild();
				parent=primaryExpression(_t,env);
				_t = retTree_;
				idd = (AST)_t;
				match(_t,ID);
				_t = _t.getNextSibling();
				_t = __t479;
				_t = _t.getNextSibling();
				if (0 == inputState.guessing) {
					prim = EvalUtil.EvalField( env, parent, idd.getText() );
				}
				break;
			}
			// primaryExpression has no ID case because a variable and a function call both start
			// with an ID node and can't be told apart by type alone.
			default:
				bool synPredMatched484 = false;
				// A trial match checks whether the ID's first child is LPAREN, with guessing
				// raised so nothing is evaluated; a RecognitionException means it is not. _t and
				// guessing are restored afterwards, so the real match below starts from the same
				// node.
				if ((_t.Type==ID)) {
					AST __t484 = _t;
					synPredMatched484 = true;
					inputState.guessing++;
					try {
						{
							AST __t485 = _t;
							AST tmp11_AST_in = (AST)_t;
							match(_t,ID);
							_t = _t.getFirstChild();
							AST tmp12_AST_in = (AST)_t;
							match(_t,LPAREN);
							_t = _t.getNextSibling();
							_t = __t485;
							_t = _t.getNextSibling();
						}
					}
					catch (RecognitionException) {
						synPredMatched484 = false;
					}
					_t = __t484;
					inputState.guessing--;
				}
				// Call form: the arguments are the children of the LPAREN node. They are all
				// evaluated before EvalFunc receives the ID text as the function name.
				if ( synPredMatched484 ) {
					AST __t482 = _t;
					id = _t==ASTNULL ? null :(AST)_t;
					AST id_AST_in = (AST)_t;
					match(_t,ID);
					_t = _t.getFirstChild();
					AST __t483 = _t;
					AST tmp13_AST_in = (AST)_t;
					match(_t,LPAREN);
					_t = _t.getFirstChild();
					ArrayList args=parenArgs(_t,env);
					_t = retTree_;
					_t = __t483;
					_t = _t.getNextSibling();
					_t = __t482;
					_t = _t.getNextSibling();
					if (0 == inputState.guessing) {
						prim = EvalUtil.EvalFunc( env, id.getText(), args );
					}
				}
				else if ((_t.Type==ID)) {
					idd = (AST)_t;
					match(_t,ID);
					_t = _t.getNextSibling();
					if (0 == inputState.guessing) {
						prim = EvalUtil.EvalVar( env, idd.getText() );
					}
				}
			else {
				throw new NoViableAltException(_t);
			}
			break;
			}
		retTree_ = _t;
		return prim;
	}
	
	/// <summary>
	/// Evaluates sibling expressions from _t onward, in order, and stops at the first node whose
	/// type is not in tokenSet_0_. The list is empty when the first node already fails the test,
	/// and values are added only when not guessing.
	/// </summary>
	public ArrayList  parenArgs(AST _t,
		FMRuntimeEnv env
	) {		ArrayList ret;
		
		AST parenArgs_AST_in = (AST)_t;
		ret = new ArrayList();
		
		
		
		for (;;) {
			// Past the last sibling _t becomes null; swapping in ASTNULL lets the set test decide
			// the stop the same way as for any other node.
			if (_t == null) _t = ASTNULL;
			if ((tokenSet_0_.member(_t.Type))) {
				FMValue o;
				
				o=expr(_t,env);
				_t = retTree_;
				
				if (0 == inputState.guessing) {
					ret.Add( (object)o );
				}
			}
			else {
				break;
			}
		}
		retTree_ = _t;
		return ret;
	}
	
	
	/// <summary>
	/// The index of each entry equals its token constant, so tokenNames_[LNOT], index 4, is "NOT"
	/// and tokenNames_[TRUE], index 19, is "True". Entries 0 and 2 have no constant, and the order
	/// must stay in step with the constants above.
	/// </summary>
	public static readonly string[] tokenNames_ = new string[] {
		@"""<0>""",
		@"""EOF""",
		@"""<2>""",
		@"""NULL_TREE_LOOKAHEAD""",
		@"""NOT""",
		@"""OR""",
		@"""AND""",
		@"""XOR""",
		@"""EQUAL""",
		@"""NOT_EQUAL""",
		@"""LTHAN""",
		@"""GTHAN""",
		@"""LE""",
		@"""GE""",
		@"""ROOT""",
		@"""ME""",
		@"""ME_IDX""",
		@"""PARENT""",
		@"""PARAM""",
		@"""True""",
		@"""False""",
		@"""UNARY_PLUS""",
		@"""UNARY_MINUS""",
		@"""INDEX_OP""",
		@"""PLUS""",
		@"""MINUS""",
		@"""STAR""",
		@"""DIV""",
		@"""EXP""",
		@"""ID""",
		@"""LPAREN""",
		@"""LBRACK""",
		@"""RBRACK""",
		@"""DOT""",
		@"""COMMA""",
		@"""RPAREN""",
		@"""INTEGER_LITERAL""",
		@"""REAL_LITERAL""",
		@"""STRING_LITERAL""",
		@"""WS""",
		@"""NEWLINE""",
		@"""SL_COMMENT""",
		@"""ESC""",
		@"""DECIMAL_DIGIT""",
		@"""EXPONENT_PART""",
		@"""SIGN""",
		@"""QUOTE"""
	};
	
	/// <summary>
	/// Each set bit of this array, read as a token type number, belongs to the set parenArgs uses
	/// to decide whether a node starts another argument.
	/// </summary>
	private static long[] mk_tokenSet_0_() {
		long[] data = new long[]{490700013552L, 0L};
		return data;
	}
	public static readonly BitSet  tokenSet_0_ = new BitSet(mk_tokenSet_0_());
	}
	}
